Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing

''' <summary>
''' 按页的识别结果信息
''' </summary>
Public Class Page
''' <summary>
''' Size, picture and layout are Friend fields set elsewhere; until then Layout and Picture
''' are Nothing and Width and Height are 0.
''' </summary>
Private _document As Document
Friend _height As Int32
Friend _layout As Layout
Private _pageId As Int32
Friend _picture As Bitmap
Friend _width As Int32

    ''' <summary>
    ''' 创建指定的页
    ''' </summary>
    ''' <param name="document">所属的文档结果</param>
    ''' <param name="pageId">页编号</param>
Public Sub New(ByVal document As Document, ByVal pageId As Int32)
' Keeps a back reference so a page can reach its Document and the other pages.
Me._document = document
Me._pageId = pageId
End Sub

    ''' <summary>
    ''' 获取所属的文档结果
    ''' </summary>
Public ReadOnly Property Document() As Document
Get
Return Me._document
End Get
End Property

    ''' <summary>
    ''' 获取页面高度
    ''' </summary>
Public ReadOnly Property Height() As Int32
Get
Return Me._height
End Get
End Property

    ''' <summary>
    ''' 获取布局信息
    ''' </summary>
Public ReadOnly Property Layout() As Layout
Get
Return Me._layout
End Get
End Property

    ''' <summary>
    ''' 获取页编号
    ''' </summary>
Public ReadOnly Property PageId() As Int32
Get
Return Me._pageId
End Get
End Property

    ''' <summary>
    ''' 获取所截取的图片
    ''' </summary>
Public ReadOnly Property Picture() As Bitmap
Get
Return Me._picture
End Get
End Property

    ''' <summary>
    ''' 获取页面宽度
    ''' </summary>
Public ReadOnly Property Width() As Int32
Get
Return Me._width
End Get
End Property
End Class
