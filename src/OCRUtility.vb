' Two shared checks used by Optimize and GetRectLayout: whether a word is kept, and whether it is
' joined to its neighbours with a space.
Imports Microsoft.VisualBasic

''' <summary>
''' 识别用的连续工具
''' </summary>
Public Class OCRUtility
    ''' <summary>
    ''' 判断一个字符串是否是ANSI字符
    ''' </summary>
    Public Shared Function TextAnsi(ByVal word As String) As Boolean
        For Each c As Char In word
            ' Characters up to U+00FF count as ANSI, and an empty string returns True.
            If c > ChrW(&HFF) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 检测是否指定文字是有效的
    ''' </summary>
    ''' <param name="word">指定的文字或图片</param>
Public Shared Function WordValid(ByVal word As Word) As Boolean
' A box under 3 pixels in either width or height is dropped, and so is an empty Rect.
Return (word.Rect.Width >= 3 AndAlso word.Rect.Height >= 3)
End Function
End Class
