' A line of recognized text. The builders append its text word by word and call SetRect for each
' word, so its box grows to enclose every word added to it.
Imports Microsoft.VisualBasic
Imports System.Drawing

''' <summary>
''' 行识别信息
''' </summary>
Public Class Line
''' <summary>
''' Left and top start at the largest value and right and bottom at the smallest, so the first
''' SetRect replaces all four edges.
''' </summary>
Private _bottom As Int32 = -Int32.MaxValue
Private _layout As Layout
Private _left As Int32 = Int32.MaxValue
Private _lineId As Int32
Private _right As Int32 = -Int32.MaxValue
Friend _text As String = ""
Private _top As Int32 = Int32.MaxValue

    ''' <summary>
    ''' 创建新的行识别
    ''' </summary>
    ''' <param name="layout">所属的布局</param>
    ''' <param name="lineId">行编号</param>
    Public Sub New(ByVal layout As Layout, ByVal lineId As Int32)
        Me._layout = layout
        Me._lineId = lineId
    End Sub

    ''' <summary>
    ''' 设置行范围
    ''' </summary>
    Friend Sub SetRect(ByVal value As Rectangle)
        ' For words (10,5,20,10) and (35,4,15,12), the edges become left 10, top 4, right 50,
        ' bottom 16, giving Rect (10,4,40,12).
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

    ''' <summary>
    ''' 获取所属的布局
    ''' </summary>
    Public ReadOnly Property Layout() As Layout
        Get
            Return Me._layout
        End Get
    End Property

    ''' <summary>
    ''' 获取行编号
    ''' </summary>
    Public ReadOnly Property LineId() As Int32
        Get
            Return Me._lineId
        End Get
    End Property

    ''' <summary>
    ''' 获取范围
    ''' </summary>
    Public ReadOnly Property Rect() As Rectangle
        Get
            ' The builders call SetRect for the first word as soon as a Line is created, so the
            ' starting extreme values never reach here.
            Return New Rectangle(Me._left, Me._top, Me._right - Me._left, Me._bottom - Me._top)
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
