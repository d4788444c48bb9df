' Stand-in for MODI's Image, one page of a Document; recognition is handed on to Debian's tesseract.

''' <summary>
''' A page of the file and its recognized layout
''' </summary>
Public Class Image
    Friend _layout As Layout

    Friend Sub New(ByVal picture As Bitmap)
        Me.Picture = picture
    End Sub

    ''' <summary>
    ''' The words found by OCR; Nothing before it
    ''' </summary>
    Public ReadOnly Property Layout As Layout
        Get
            Return Me._layout
        End Get
    End Property

    Public ReadOnly Property Picture As Bitmap

    Public ReadOnly Property PixelHeight As Integer
        Get
            Return Me.Picture.Height
        End Get
    End Property

    Public ReadOnly Property PixelWidth As Integer
        Get
            Return Me.Picture.Width
        End Get
    End Property
End Class
