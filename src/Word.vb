' A single recognized word. Initialize fills it with MODI's ids, while Optimize and GetRectLayout
' create copies whose WordId, LineId and RegionId follow their own numbering. The fields are
' Friend so the builders can set them after construction.
Imports Microsoft.VisualBasic
Imports System.Drawing

''' <summary>
''' 文字
''' </summary>
Public Class Word
Private _layout As Layout
Friend _lineId As Int32
Friend _recognitionConfidence As Int32
''' <summary>
''' Left as the empty rectangle until a box is set, and an empty Rect fails WordValid.
''' </summary>
Friend _rect As Rectangle
Friend _regionId As Int32
Friend _text As String
Private _wordId As Int32

Public Sub New(ByVal layout As Layout, ByVal wordId As Int32)
Me._layout = layout
Me._wordId = wordId
End Sub

Public ReadOnly Property Layout() As Layout
Get
Return Me._layout
End Get
End Property

Public ReadOnly Property LineId() As Int32
Get
Return Me._lineId
End Get
End Property

Public ReadOnly Property RecognitionConfidence() As Int32
Get
Return Me._recognitionConfidence
End Get
End Property

Public ReadOnly Property Rect() As Rectangle
Get
Return Me._rect
End Get
End Property

Public ReadOnly Property RegionId() As Int32
Get
Return Me._regionId
End Get
End Property

Public ReadOnly Property Text() As String
Get
Return Me._text
End Get
End Property

Public ReadOnly Property WordId() As Int32
Get
Return Me._wordId
End Get
End Property
End Class
