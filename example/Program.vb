''' <summary>
''' The library's example: OCRExample file.tif Language x,y,width,height
''' </summary>
Module Program
    Function Main(ByVal args As String()) As Integer
        ' Fewer than three arguments (path, Language member name, x,y,width,height) ends with exit
        ' code 2, before any file is opened.
        If args.Length < 3 Then
            Console.Error.WriteLine("Usage: OCRExample file.tif Language x,y,width,height")
            Return 2
        End If
        Try
            ' Enum.Parse takes the member name case-sensitively and throws on an unknown name,
            ' which the Catch turns into exit code 1.
            Dim language As Language = CType([Enum].Parse(GetType(Language), args(1)), Language)
            ' "10,20,300,40" becomes {10, 20, 300, 40}; fewer than four numbers makes r(3) throw,
            ' also caught below.
            Dim r As Integer() = Array.ConvertAll(args(2).Split(","c), AddressOf Integer.Parse)
            Using document As New Document(args(0), language)
                AddHandler document.ProgressChanged, Sub(progress As Integer, ByRef cancel As Boolean) Console.WriteLine("Progress: " & progress & "%")
                ' Initialize runs recognition and raises ProgressChanged, so it must come before
                ' Text and GetTextAt read the pages.
                document.Initialize()
                Console.WriteLine("Text:" & vbCrLf & document.Text)
                ' The first argument of GetTextAt is the page index, so only the first page is
                ' searched.
                Console.WriteLine("Text at " & args(2) & ":" & vbCrLf & document.GetTextAt(0, New Rectangle(r(0), r(1), r(2), r(3))))
                ' Optimize rewrites the layouts, so the second Text can differ from the first.
                document.Optimize()
                Console.WriteLine("Optimized text:" & vbCrLf & document.Text)
            End Using
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function
End Module
