''' <summary>
''' 分页控件：链接到列表的各页，保留请求中其他的查询参数
''' </summary>
Partial Public Class PageControl
    Inherits System.Web.UI.UserControl

    Public _urlPageIndexName As String = "page"
    Public _pageSize As Integer
    Public PageCount As Integer

    ''' <summary>
    ''' 当前页 (1 .. PageCount)
    ''' </summary>
    Protected ReadOnly Property PageIndex() As Integer
        Get
            Dim index As Integer
            Integer.TryParse(Request.QueryString(_urlPageIndexName), index)
            Return Math.Max(1, Math.Min(index, PageCount))
        End Get
    End Property

    ''' <summary>
    ''' 第 index 页的链接
    ''' </summary>
    Protected Function PageUrl(ByVal index As Integer) As String
        Dim query As Specialized.NameValueCollection = HttpUtility.ParseQueryString(Request.QueryString.ToString())
        query(_urlPageIndexName) = Math.Max(1, Math.Min(index, PageCount)).ToString()
        Return Request.Path & "?" & query.ToString()
    End Function

End Class
