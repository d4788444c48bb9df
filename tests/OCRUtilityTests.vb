''' <summary>
''' Checks OCRUtility's two filters: TextAnsi accepts empty and Latin-1 text and rejects CJK, and
''' WordValid rejects a box only 2 pixels wide while accepting 3.
''' </summary>
Public Class OCRUtilityTests
    <Fact>
    Public Sub TextAnsiPassesLatin1Only()
        Assert.True(OCRUtility.TextAnsi("café"))
        Assert.True(OCRUtility.TextAnsi(""))
        Assert.False(OCRUtility.TextAnsi("中"))
    End Sub

    <Fact>
    Public Sub WordValidDropsBoxesUnderThreePixels()
        Dim word As New Word(Nothing, 1)
        word._rect = New Rectangle(0, 0, 3, 3)
        Assert.True(OCRUtility.WordValid(word))
        word._rect = New Rectangle(0, 0, 2, 10)
        Assert.False(OCRUtility.WordValid(word))
    End Sub
End Class
