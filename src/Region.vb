' A text region with the same growing bounds as Line. Its text joins its lines with CrLf, and the
' builders add to that text as words arrive.
Imports Microsoft.VisualBasic
Imports System.Drawing

''' <summary>
''' 区域
''' </summary>
Public Class Region
Private _bottom As Int32 = -Int32.MaxValue
Private _layout As Layout
Private _left As Int32 = Int32.MaxValue
Private _regionId As Int32
Private _right As Int32 = -Int32.MaxValue
''' <summary>
''' Words are joined as in line text, and a CrLf is added each time a new Line begins inside this
''' region.
''' </summary>
Friend _text As String = ""
Private _top As Int32 = Int32.MaxValue

Public Sub New(ByVal layout As Layout, ByVal regionId As Int32)
Me._layout = layout
Me._regionId = regionId
End Sub

''' <summary>
''' Each edge only widens, so after all the words the box encloses every word in the region.
''' </summary>
Friend Sub SetRect(ByVal value As Rectangle)
If value.Left < Me._left Then
Me._left = value.Left
End If
If value.Top < Me._top Then
Me._top = value.Top
End If
If value.Bottom > Me._bottom Then
Me._bottom = value.Bottom
End If
If value.Right > Me._right Then
Me._right = value.Right
End If
End Sub

Public ReadOnly Property Layout() As Layout
Get
Return Me._layout
End Get
End Property

Public ReadOnly Property Rect() As Rectangle
Get
' Width and height are right minus left and bottom minus top, taken from the widest edges seen so
' far.
Return New Rectangle(Me._left, Me._top, Me._right - Me._left, Me._bottom - Me._top)
End Get
End Property

Public ReadOnly Property RegionId() As Int32
Get
Return Me._regionId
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
End Class
