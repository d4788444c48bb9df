' Stand-in for MODI's Layout: the words of a page, read from Debian's tesseract.

''' <summary>
''' The words that tesseract finds on a page
''' </summary>
Public Class Layout
    ''' <summary>
    ''' Runs tesseract on the page and reads its word rows: level, page, block, paragraph, line,
    ''' word, left, top, width, height, confidence, text.
    ''' </summary>
    Friend Sub New(ByVal picture As Bitmap, ByVal LangId As Integer, ByVal language As String)
        Me.Language = LangId
        Me.Text = ""
        Dim file As String = Path.GetTempFileName()
        Try
            picture.Save(file, ImageFormat.Png)
            Dim info As New ProcessStartInfo("tesseract", """" & file & """ stdout -l " & language & " -c debug_file=/dev/null tsv")
            info.UseShellExecute = False
            info.RedirectStandardOutput = True
            info.StandardOutputEncoding = System.Text.Encoding.UTF8
            Using tesseract As Process = Process.Start(info)
                Dim lineKey As String = Nothing
                Dim lineId As Integer = -1
                Dim row As String = tesseract.StandardOutput.ReadLine()
                While row IsNot Nothing
                    Dim cells As String() = row.Split(ControlChars.Tab)
                    If cells.Length = 12 AndAlso cells(0) = "5" AndAlso cells(11).Trim() <> "" Then
                        Dim key As String = cells(2) & "." & cells(3) & "." & cells(4)
                        If Me.Words.Count > 0 Then
                            Me.Text &= If(key = lineKey, " ", ControlChars.CrLf)
                        End If
                        If key <> lineKey Then
                            lineKey = key
                            lineId += 1
                        End If
                        Dim left As Integer = CInt(cells(6)), top As Integer = CInt(cells(7))
                        Dim box As New Rect(left, top, left + CInt(cells(8)), top + CInt(cells(9)))
                        Dim confidence As Integer = CInt(Double.Parse(cells(10), Globalization.CultureInfo.InvariantCulture))
                        Me.Words.Add(New Word(Me.Words.Count, lineId, CInt(cells(2)), confidence, cells(11), box))
                        Me.Text &= cells(11)
                        Me.NumChars += cells(11).Length
                    End If
                    row = tesseract.StandardOutput.ReadLine()
                End While
                tesseract.WaitForExit()
                If tesseract.ExitCode <> 0 Then
                    Throw New Exception("tesseract failed on language " & language & ".")
                End If
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' The MODI language code the page was recognized in
    ''' </summary>
    Public ReadOnly Property Language As Integer

    Public ReadOnly Property NumChars As Integer

    Public ReadOnly Property NumWords As Integer
        Get
            Return Me.Words.Count
        End Get
    End Property

    ''' <summary>
    ''' The words joined by spaces, and lines by CrLf
    ''' </summary>
    Public ReadOnly Property Text As String

    Public ReadOnly Property Words As New List(Of Word)
End Class
