' Stand-in for MODI's Word and its rectangle, as Debian's tesseract reports them.

''' <summary>
''' A recognized word
''' </summary>
Public Class Word
    Friend Sub New(ByVal id As Integer, ByVal lineId As Integer, ByVal regionId As Integer, ByVal confidence As Integer, ByVal text As String, ByVal box As Rect)
        Me.Id = id
        Me.LineId = lineId
        Me.RegionId = regionId
        Me.RecognitionConfidence = confidence
        Me.Text = text
        Me.Rects.Add(box)
    End Sub

    Public ReadOnly Property Id As Integer
    ''' <summary>
    ''' One id a tesseract line of the page, from 0
    ''' </summary>
    Public ReadOnly Property LineId As Integer
    ''' <summary>
    ''' Tesseract's block
    ''' </summary>
    Public ReadOnly Property RegionId As Integer
    Public ReadOnly Property RecognitionConfidence As Integer
    Public ReadOnly Property Rects As New List(Of Rect)
    Public ReadOnly Property Text As String
End Class

''' <summary>
''' A word's box in pixels
''' </summary>
Public Class Rect
    Friend Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
        Me.Left = left
        Me.Top = top
        Me.Right = right
        Me.Bottom = bottom
    End Sub

    Public ReadOnly Property Bottom As Integer
    Public ReadOnly Property Left As Integer
    Public ReadOnly Property Right As Integer
    Public ReadOnly Property Top As Integer
End Class
