' Stand-in for MODI's Document, the Office OCR component's COM class, which can't be had here:
' recognition is handed on to Debian's tesseract.

''' <summary>
''' A TIFF file opened for recognition, with one Image a page
''' </summary>
<ProgId("MODI.Document")>
Public Class Document
    ''' <summary>
    ''' Raised after each page with the percent done; a handler that sets Cancel stops recognition.
    ''' </summary>
    Public Event OnOCRProgress(ByVal Progress As Integer, ByRef Cancel As Boolean)

    ''' <summary>
    ''' The pages of the file, in order
    ''' </summary>
    Public ReadOnly Property Images As New List(Of Image)

    ''' <summary>
    ''' Opens the TIFF file and makes one Image per page.
    ''' </summary>
    Public Sub Create(ByVal FileName As String)
        Using file As New Bitmap(FileName)
            For i As Integer = 0 To file.GetFrameCount(FrameDimension.Page) - 1
                file.SelectActiveFrame(FrameDimension.Page, i)
                Me.Images.Add(New Image(New Bitmap(file)))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Recognizes every page in the language given by its MODI code; a cancel throws, so no
    ''' half result is handed back.
    ''' </summary>
    Public Sub OCR(ByVal LangId As Integer)
        Dim language As String = "eng"
        Select Case LangId
            Case 2052
                language = "chi_sim"
            Case 1028
                language = "chi_tra"
            Case 17
                language = "jpn"
        End Select
        For i As Integer = 0 To Me.Images.Count - 1
            Me.Images(i)._layout = New Layout(Me.Images(i).Picture, LangId, language)
            Dim cancel As Boolean = False
            RaiseEvent OnOCRProgress((i + 1) * 100 \ Me.Images.Count, cancel)
            If cancel Then
                Throw New OperationCanceledException("OCR canceled.")
            End If
        Next
    End Sub
End Class
