''' <summary>
''' The jobs through Document and the MODI stand-in, on scan.tif: "QUICK BROWN FOX" and
''' "LAZY DOG JUMPS" in two blocks of an 800x300 page, then "SECOND PAGE" on a 600x200 page.
''' </summary>
Public Class DocumentTests
    ''' <summary>
    ''' Each call opens scan.tif again and reruns recognition, so tests that change words do not
    ''' affect one another.
    ''' </summary>
    Private Shared Function Recognized() As Document
        Dim document As New Document("scan.tif", Language.English)
        document.Initialize()
        Return document
    End Function

    <Fact>
    Public Sub ModiInstalledFindsTheEngine()
        Assert.True(Document.ModiInstalled)
    End Sub

    <Fact>
    Public Sub NewAcceptsOnlyTiffNames()
        Assert.NotNull(New Document("SCAN.TIF", Language.English))
        Assert.NotNull(New Document("a.tiff", Language.English))
        ' Nothing, blanks and a non-TIFF extension all fail with one message, while the lines
        ' above show that .TIF and .tiff pass regardless of case.
        For Each name As String In {Nothing, "  ", "a.png"}
            Assert.Equal("Not a Tiff Format", Assert.Throws(Of ArgumentException)(Function() New Document(name, Language.English)).Message)
        Next
    End Sub

    <Fact>
    Public Sub InitializeRecognizesEveryPage()
        Dim document As New Document("scan.tif", Language.English)
        ' Before Initialize, Pages throws a plain Exception whose message is the name
        ' NotInitializedException.
        Assert.Equal("NotInitializedException", Assert.Throws(Of Exception)(Function() document.Pages).Message)
        document.Initialize()
        Assert.Equal({0, 1}, Array.ConvertAll(document.Pages, Function(p) p.PageId))
        Assert.Equal(New Size(800, 300), New Size(document.Pages(0).Width, document.Pages(0).Height))
        Assert.Equal(New Size(600, 200), document.Pages(1).Picture.Size)
        Dim layout As Layout = document.Pages(0).Layout
        Assert.Equal(CInt(Language.English), layout.Language)
        Assert.Equal({"QUICK", "BROWN", "FOX", "LAZY", "DOG", "JUMPS"}, Array.ConvertAll(layout.Words, Function(w) w.Text))
        Assert.Equal(6, layout.NumWords)
        ' 25 is 5+5+3+4+3+5, so the spaces between words are not counted.
        Assert.Equal(25, layout.NumChars)
        Dim fox As Word = layout.Words(2)
        ' Ranges rather than exact values allow for small shifts in the boxes the engine reports.
        Assert.InRange(fox.Rect.Left, 310, 330)
        Assert.InRange(fox.Rect.Top, 45, 60)
        ' FOX ends the first block and LAZY starts the second, so both the line and region ids
        ' change between them.
        Assert.NotEqual(fox.LineId, layout.Words(3).LineId)
        Assert.NotEqual(fox.RegionId, layout.Words(3).RegionId)
        ' Lines is Nothing straight after Initialize and is filled only by GetRectLayout or
        ' Optimize.
        Assert.Null(layout.Lines)
    End Sub

    <Fact>
    Public Sub ProgressRisesAndCancelStopsRecognition()
        Dim document As New Document("scan.tif", Language.English)
        Dim seen As New List(Of Integer)
        AddHandler document.ProgressChanged, Sub(progress As Integer, ByRef cancel As Boolean) seen.Add(progress)
        document.Initialize()
        Assert.Equal(100, seen(seen.Count - 1))
        ' Comparing with the sorted copy proves that the reported percentages never go down.
        Assert.Equal(seen.OrderBy(Function(p) p), seen)
        document = New Document("scan.tif", Language.English)
        AddHandler document.ProgressChanged, Sub(progress As Integer, ByRef cancel As Boolean) cancel = True
        ' A handler that sets cancel makes Initialize throw, and Pages stays unavailable
        ' afterwards.
        Assert.ThrowsAny(Of Exception)(Sub() document.Initialize())
        Assert.Throws(Of Exception)(Function() document.Pages)
    End Sub

    <Fact>
    Public Sub TextJoinsPagesWithNoSeparator()
        ' Pages are joined with no separator, so JUMPS runs straight into SECOND.
        Assert.Equal("QUICK BROWN FOX" & vbCrLf & "LAZY DOG JUMPSSECOND PAGE", Recognized().Text)
    End Sub

    <Fact>
    Public Sub GetTextAtKeepsTheWordsInTheRectangle()
        Dim document As Document = Recognized()
        Assert.Equal("QUICK BROWN FOX", document.GetTextAt(0, New Rectangle(0, 0, 800, 120)))
        Dim layout As Layout = document.Pages(0).Layout.GetRectLayout(New Rectangle(0, 150, 800, 100))
        Assert.Equal("LAZY DOG JUMPS", layout.Text)
        ' The sub-layout numbers its words from 1, not by their positions 3 to 5 on the page, and
        ' NumChars is 4+3+5.
        Assert.Equal({1, 2, 3}, Array.ConvertAll(layout.Words, Function(w) w.WordId))
        Assert.Equal(1, layout.Lines.Single().LineId)
        Assert.Equal(1, layout.Regions.Single().RegionId)
        Assert.Equal(12, layout.NumChars)
    End Sub

    <Fact>
    Public Sub OptimizeDropsNoiseAndNumbersAcrossPages()
        Dim document As Document = Recognized()
        Dim words As Word() = document.Pages(0).Layout.Words
        words(0)._text = "中"
        words(1)._text = "文"
        ' A box 2 pixels wide is under the three-pixel minimum, so Optimize drops FOX as noise.
        words(2)._rect = New Rectangle(320, 54, 2, 27)
        document.Optimize()
        Dim first As Layout = document.Pages(0).Layout
        Assert.Equal("中文" & vbCrLf & "LAZY DOG JUMPS", first.Text)
        Assert.Equal(5, first.NumWords)
        ' The five words left are 中, 文, LAZY, DOG and JUMPS, so NumChars is 1+1+4+3+5 = 14, and
        ' the two CJK words join with no space.
        Assert.Equal(14, first.NumChars)
        Assert.Equal({1, 2}, Array.ConvertAll(first.Lines, Function(l) l.LineId))
        Assert.Equal("LAZY DOG JUMPS", first.Lines(1).Text)
        Assert.True(first.Lines(0).Rect.Contains(first.Words(1).Rect))
        Dim second As Layout = document.Pages(1).Layout
        ' Numbering runs on across pages, so page 1 starts at word 6 after the five kept on page
        ' 0, and its line and region become 3 after lines and regions 1 and 2.
        Assert.Equal(6, second.Words(0).WordId)
        Assert.Equal(3, second.Lines.Single().LineId)
        Assert.Equal(3, second.Regions.Single().RegionId)
        Assert.Equal("SECOND PAGE", second.Regions(0).Text)
    End Sub

    <Fact>
    Public Sub DisposeDropsThePages()
        Dim document As Document = Recognized()
        document.Dispose()
        ' Dispose leaves Pages as Nothing instead of making it throw.
        Assert.Null(document.Pages)
    End Sub
End Class
