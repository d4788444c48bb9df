' Holds one page's OCR text, its word, line and region arrays and its counts. The fields are
' Friend so that Document can fill them in. GetRectLayout builds a new, separate Layout for the
' same page from the words whose boxes meet a rectangle, grouping them the same way Optimize does.
Imports Microsoft.VisualBasic
Imports System.Collections
Imports System.Drawing
Imports System.Text

''' <summary>
''' 按页的文字分布信息
''' </summary>
Public Class Layout
Friend _language As Int32
Friend _lines As Line()
Friend _numChars As Int32
Friend _numWords As Int32
Friend _regions As Region()
Friend _text As String
Friend _words As Word()
Private m_page As Page

Public Sub New(ByVal page As Page)
Me.m_page = page
End Sub


''' <summary>
''' Any overlap with rect keeps the whole word and all of its text. The returned Layout points to
''' the same page, but the page's own layout is left unchanged.
''' </summary>
Public Function GetRectLayout(ByVal rect As Rectangle) As Layout
Dim textBuilder As New StringBuilder()
Dim lastLineId As Integer = -1
Dim lastRegionId As Integer = -1
Dim lastWord As Word = Nothing
Dim line As Line = Nothing
Dim region As Region = Nothing
Dim wordId As Integer = 0
Dim lineId As Integer = 0
Dim regionId As Integer = 0
Dim currentPage As Page = Me.Page
Dim result As Layout = New Layout(currentPage)

Dim words As New ArrayList()
Dim lines As New ArrayList()
Dim regions As New ArrayList()


' Reads the page's stored layout, not Me, so calling this on a Layout that GetRectLayout returned
' still searches the page's full word list.
For i As Integer = 0 To currentPage.Layout.Words.Length - 1
Dim word As Word = currentPage.Layout.Words(i)
If Not OCRUtility.WordValid(word) OrElse Rectangle.Intersect(rect, word.Rect) = Rectangle.Empty Then
	Continue For
ElseIf lastLineId <> -1 AndAlso lastRegionId <> -1 AndAlso (word.LineId <> lastLineId OrElse word.RegionId <> lastRegionId) Then
	textBuilder.Append(ControlChars.CrLf)
End If
If word.LineId <> lastLineId Then
	lastLineId = word.LineId
	lineId += 1
	line = New Line(result, lineId)
	lines.Add(line)
End If
If word.RegionId <> lastRegionId Then
	lastRegionId = word.RegionId
	regionId += 1
	region = New Region(result, regionId)
	regions.Add(region)
End If
line.SetRect(word.Rect)
region.SetRect(word.Rect)
' An empty line has just started; a line break parts it from the region's text.
If region._text.Length > 0 AndAlso line._text.Length = 0 Then
	region._text += ControlChars.CrLf
End If
' Latin-range words get a separating space and other words are joined directly, the same as in
' Optimize.
If OCRUtility.TextAnsi(word.Text) Then
	line._text += (If(line._text.Length = 0, "", " ") & word.Text)
	region._text += (If(region._text.Length = 0, "", " ") & word.Text)
	Dim textSoFar As String = textBuilder.ToString()
	textBuilder.Append((If(textSoFar.Length = 0 OrElse textSoFar.EndsWith(ControlChars.CrLf), "", " ")) & word.Text)
Else
	line._text += word.Text
	region._text += word.Text
	textBuilder.Append(word.Text)
End If

' Word, line and region ids restart at 1 on each call, separate from the numbering Optimize uses.
wordId += 1
lastWord = New Word(result, wordId)
lastWord._lineId = line.LineId
lastWord._recognitionConfidence = word.RecognitionConfidence
lastWord._rect = word.Rect
lastWord._regionId = region.RegionId
lastWord._text = word.Text

words.Add(lastWord)
result._numWords += 1
result._numChars += word.Text.Length

Next

result._words = CType(words.ToArray(GetType(Word)), Word())
result._lines = CType(lines.ToArray(GetType(Line)), Line())
result._regions = CType(regions.ToArray(GetType(Region)), Region())
result._text = textBuilder.ToString()

Return result
End Function

''' <summary>
''' 获取当前文档识别所指定的语言参数
''' </summary>
Public ReadOnly Property Language() As Int32
Get
Return Me._language
End Get
End Property

''' <summary>
''' 获取所有行级别的信息
''' </summary>
Public ReadOnly Property Lines() As Line()
Get
' Nothing for a layout filled only by Initialize, until Optimize builds the lines.
Return Me._lines
End Get
End Property

''' <summary>
''' 获取总字符数
''' </summary>
Public ReadOnly Property NumChars() As Int32
Get
Return Me._numChars
End Get
End Property

''' <summary>
''' 获取总文字数
''' </summary>
Public ReadOnly Property NumWords() As Int32
Get
Return Me._numWords
End Get
End Property

''' <summary>
''' 获取所在的页面
''' </summary>
Public ReadOnly Property Page() As Page
Get
Return Me.m_page
End Get
End Property

''' <summary>
''' 获取所有区域的信息
''' </summary>
Public ReadOnly Property Regions() As Region()
Get
Return Me._regions
End Get
End Property

''' <summary>
''' 获取文字内容
''' </summary>
Public ReadOnly Property Text() As String
Get
Return Me._text
End Get
End Property

''' <summary>
''' 获取所有文字信息
''' </summary>
Public ReadOnly Property Words() As Word()
Get
Return Me._words
End Get
End Property
End Class
