''' <summary>
''' 宝贝属性名，如 颜色分类、尺码
''' </summary>
Public Class ItemProperty
    Public name As String
End Class

''' <summary>
''' 一笔购物交易
''' </summary>
Public Class TaoBaoTrade
    Public buyernick As String
    Public buyernickLevel As String
    ''' <summary>
    ''' Values follow the order of the ItemProperty list passed to CatchTrades; the tests expect ""
    ''' where a row lacks a property.
    ''' </summary>
    Public propertys As New List(Of String)
    Public price As Double
    Public amount As Integer
    Public tradedate As Date
End Class

''' <summary>
''' 搜索结果中的一个宝贝
''' </summary>
Public Class TaoBaoItem
    Public url As String
    Public title As String
    Public Place As String
    Public Services As String
    ''' <summary>
    ''' The tests expect 0 when the listing shows non-numeric price text.
    ''' </summary>
    Public Price As Double
    Public shipping As Double
End Class
