' Runs OCR on one TIFF file and exposes the result as pages, layouts, lines, regions and words.
' The constructor only checks that MODI is registered and that the name ends in .tif or .tiff.
' Initialize then runs OCR and copies each image's size, picture, text and words into Page, Layout
' and Word objects. Optimize rebuilds each page's layout from the valid words only, numbering
' lines and regions and rebuilding the text. Pages, Text, GetTextAt and Optimize all read through
' Pages, which throws until Initialize has finished, so Initialize must be called first.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Text

''' <summary>
''' cancel is ByRef, so a value a handler sets is handed back to whoever raised the event.
''' </summary>
Public Delegate Sub ProgressChangedEventHandler(ByVal progress As Integer, ByRef cancel As Boolean)
''' <summary>
''' 图像OCR处理后的结果文档
''' </summary>
Public Class Document
	Implements IDisposable
	''' <summary>
	''' 待识别的文件名
	''' </summary>
	Private _fileName As String
	''' <summary>
	''' 标志当前识别类是否完成了初始化操作
	''' </summary>
	Private _initialized As Boolean
	''' <summary>
	''' 识别所使用的语言
	''' </summary>
	Private _language As Language
	Private _md As MODI.Document
	''' <summary>
	''' Stays Nothing until Initialize completes, and is read through Pages, which checks
	''' _initialized.
	''' </summary>
	Private _pages As Page()
	Public Event ProgressChanged As ProgressChangedEventHandler
	''' <summary>
	''' 用指定OCR模式创建识别类
	''' </summary>
	''' <param name="tifFileName">TIF文件名</param>
	''' <param name="language">所采用的语言解析器</param>
	Public Sub New(ByVal tifFileName As String, ByVal language As Language)
		If Not ModiInstalled Then
			Throw New Exception("MODI Not Found.")
		End If
		' The extension check ignores case and trailing text is not trimmed; the file itself is
		' not opened here, only in Initialize.
		If tifFileName Is Nothing OrElse tifFileName.Trim() = "" OrElse (Not tifFileName.ToLower().EndsWith(".tif") AndAlso Not tifFileName.ToLower().EndsWith(".tiff")) Then
			Throw New ArgumentException("Not a Tiff Format")
		End If
		Me._fileName = tifFileName
		Me._language = language
	End Sub

	''' <summary>
	''' 释放所有数据资源
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		' _initialized stays True, so after Dispose the Pages property returns Nothing instead of
		' throwing.
		Me._fileName = Nothing
		Me._pages = Nothing
	End Sub

	''' <summary>
	''' 获取指定图片和范围内的文本内容
	''' </summary>
	''' <param name="imageIndex">第几张图片</param>
	''' <param name="rect">指定的范围</param>
	Public Function GetTextAt(ByVal imageIndex As Integer, ByVal rect As Rectangle) As String
		' imageIndex is zero-based. The result is built from whatever layout the page holds at the
		' time, so after Optimize it sees only the kept words.
		Return Pages(imageIndex).Layout.GetRectLayout(rect).Text
	End Function

	''' <summary>
	''' 识别文件的每一页，生成页面信息
	''' </summary>
	Public Sub Initialize()
		Me._md = New MODI.Document()
		' The handler is attached before OCR runs, so progress reported during OCR reaches
		' ProgressChanged.
		AddHandler Me._md.OnOCRProgress, AddressOf md_OnOCRProgress
		Me._md.Create(Me._fileName)
		Me._md.OCR(Me._language)
		Dim pages As New ArrayList()
		For Each image As MODI.Image In Me._md.Images
			' Taking pages.Count before the Add gives zero-based page ids that match each page's
			' index in Pages.
			Dim page As New Page(Me, pages.Count)
			page._width = image.PixelWidth
			page._height = image.PixelHeight
			page._picture = image.Picture
			page._layout = New Layout(page)
			page._layout._language = image.Layout.Language
			page._layout._numWords = image.Layout.NumWords
			page._layout._numChars = image.Layout.NumChars
			page._layout._text = image.Layout.Text
			Dim words As New ArrayList()
			For Each w As MODI.Word In image.Layout.Words
				Dim word As New Word(page._layout, w.Id)
				word._lineId = w.LineId
				word._regionId = w.RegionId
				word._recognitionConfidence = w.RecognitionConfidence
				word._text = w.Text
				' A word may come in several boxes; its Rect covers them all.
				For Each r As MODI.Rect In w.Rects
					Dim box As Rectangle = Rectangle.FromLTRB(r.Left, r.Top, r.Right, r.Bottom)
					' _rect starts as the empty default rectangle, so the first box is taken as is
					' rather than united with the origin. For example, boxes (10,5)-(30,20) and
					' (40,5)-(60,22) give left 10, top 5, right 60, bottom 22.
					word._rect = If(word._rect.IsEmpty, box, Rectangle.Union(word._rect, box))
				Next
				words.Add(word)
			Next
			' Only the words are filled here; Lines and Regions stay Nothing until Optimize runs.
			page._layout._words = CType(words.ToArray(GetType(Word)), Word())
			pages.Add(page)
		Next
		Me._pages = CType(pages.ToArray(GetType(Page)), Page())
		' Set last, so a failure anywhere above leaves Pages throwing.
		Me._initialized = True
	End Sub

	''' <summary>
	''' 刷新当前识别进度的内容
	''' </summary>
	Private Sub md_OnOCRProgress(ByVal Progress As Integer, ByRef Cancel As Boolean)
		RaiseEvent ProgressChanged(Progress, Cancel)
	End Sub

	''' <summary>
	''' 优化处理所识别的文本，将可能中断的文本重新组合
	''' </summary>
	Public Sub Optimize()
		' These counters live outside the page loop, so word, line and region ids start at 1 and
		' keep rising across pages. If page 0 has 3 lines, page 1's first line gets id 4.
		Dim wordId As Integer = 0
		Dim lineId As Integer = 0
		Dim regionId As Integer = 0
		Dim iPage As Integer = 0
		'每一页构建一套信息
		While iPage < Pages.Length
			Dim page As Page = Pages(iPage)
			Dim layout As Layout = page.Layout
			layout._numWords = 0
			layout._numChars = 0
			Dim words As New ArrayList()
			Dim lines As New ArrayList()
			Dim regions As New ArrayList()
			Dim textBuilder As New StringBuilder()
			' -1 means no kept word yet, so the first kept word never gets a leading line break.
			Dim lastLineId As Integer = -1
			Dim lastRegionId As Integer = -1
			Dim lastWord As Word = Nothing
			Dim line As Line = Nothing
			Dim region As Region = Nothing
			Dim i As Integer = 0
			'遍历每一个文字
			While i < page.Layout.Words.Length
				Dim word As Word = page.Layout.Words(i)
				'如果文字无效，就跳过
				If Not OCRUtility.WordValid(word) Then
					i += 1
					Continue While
				ElseIf lastLineId <> -1 AndAlso lastRegionId <> -1 AndAlso (word.LineId <> lastLineId OrElse word.RegionId <> lastRegionId) Then
					textBuilder.Append(ControlChars.CrLf)
				End If
				'修改行编号
				If word.LineId <> lastLineId Then
					lastLineId = word.LineId
					lineId += 1
					line = New Line(layout, lineId)
					lines.Add(line)
				End If
				If word.RegionId <> lastRegionId Then
					lastRegionId = word.RegionId
					regionId += 1
					region = New Region(layout, regionId)
					regions.Add(region)
				End If
				line.SetRect(word.Rect)
				region.SetRect(word.Rect)
				' An empty line has just started; a line break parts it from the region's text.
				If region._text.Length > 0 AndAlso line._text.Length = 0 Then
					region._text += ControlChars.CrLf
				End If
				'附加新识别的文字
				If OCRUtility.TextAnsi(word.Text) Then
					line._text += (If(line._text.Length = 0, "", " ") & word.Text)
					region._text += (If(region._text.Length = 0, "", " ") & word.Text)
					Dim textSoFar As String = textBuilder.ToString()
					' No space at the very start of the page text or right after a line break.
					textBuilder.Append((If(textSoFar.Length = 0 OrElse textSoFar.EndsWith(ControlChars.CrLf), "", " ")) & word.Text)
				Else
					line._text += word.Text
					region._text += word.Text
					textBuilder.Append(word.Text)
				End If

				wordId += 1
				' The kept words are fresh copies whose LineId and RegionId point to the new Line
				' and Region numbering, not to MODI's ids.
				lastWord = New Word(layout, wordId)
				lastWord._lineId = line.LineId
				lastWord._recognitionConfidence = word.RecognitionConfidence
				lastWord._rect = word.Rect
				lastWord._regionId = region.RegionId
				lastWord._text = word.Text

				words.Add(lastWord)
				' The totals were reset above, so they count the kept words only.
				layout._numWords += 1
				layout._numChars += word.Text.Length

				i += 1
			End While

			' The original word array is replaced, so a later Optimize or GetTextAt works only on
			' these kept words.
			layout._words = CType(words.ToArray(GetType(Word)), Word())
			layout._lines = CType(lines.ToArray(GetType(Line)), Line())
			layout._regions = CType(regions.ToArray(GetType(Region)), Region())
			layout._text = textBuilder.ToString()

			iPage += 1
		End While
	End Sub

	''' <summary>
	''' 获取MODI是否已安装
	''' </summary>
	Public Shared ReadOnly Property ModiInstalled() As Boolean
		Get
			' False makes the lookup return Nothing instead of throwing when the ProgID is not
			' registered. A runtime with no COM throws instead; there CreateObject answers,
			' and fails when no class has that ProgID.
			Try
				Return Type.GetTypeFromProgID("MODI.Document", False) IsNot Nothing
			Catch ex As NotImplementedException
				Try
					Return CreateObject("MODI.Document") IsNot Nothing
				Catch
					Return False
				End Try
			End Try
		End Get
	End Property

	''' <summary>
	''' 获取所有页面的识别信息
	''' </summary>
	Public ReadOnly Property Pages() As Page()
		Get
			If Not Me._initialized Then
				Throw New Exception("NotInitializedException")
			Else
				Return Me._pages
			End If
		End Get
	End Property

	''' <summary>
	''' 获取解析器的文字内容
	''' </summary>
	Public ReadOnly Property Text() As String
		Get
			Dim result As String = ""
			For Each p As Page In Me.Pages
				' Page texts are joined with no separator, so one page's last line runs straight
				' into the next page's first line.
				result += p.Layout.Text
			Next
			Return result
		End Get
	End Property

End Class
