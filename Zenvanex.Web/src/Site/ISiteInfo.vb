Namespace Site

    ''' <summary>
    ''' 站点信息接口
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface ISiteInfo

        ''' <summary>
        ''' 网站名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property Name() As String

        ''' <summary>
        ''' 网站描述
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property Description() As String

        ''' <summary>
        ''' 网站LOGO
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property Logo() As String


        ''' <summary>
        ''' 协议头
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property Scheme() As String

        ''' <summary>
        ''' 请求域名(用于请求某静态页面时将提交到的地址{不同的域名访问的页面是同一个页面})
        ''' 特定的情况会用到，一般情况下与主域名一致
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property RequestDomain() As String

        ''' <summary>
        ''' 主域名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property DomainRoot() As String

        ''' <summary>
        ''' 端口号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property Port() As Integer

        ''' <summary>
        ''' 站点根目录名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property SiteRoot() As String

        ''' <summary>
        ''' 数据库类型
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property DataType() As SiteDataType

    End Interface

End Namespace
