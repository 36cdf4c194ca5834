Imports Zenvanex.ComponentModel

''' <summary>
''' UrlRewrite配置项
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class UrlRewrite

    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal name As String, ByVal path As String, ByVal pattern As String, ByVal page As String, _
                   ByVal querystring As String, ByVal domain As String, ByVal directory As String)
        ' All seven strings are stored as given, with no checks. UrlRewriteCollection passes them
        ' in this parameter order, which differs from the attribute order ToString writes.
        Me._Name = name
        Me._Path = path
        Me._Pattern = pattern
        Me._Page = page
        Me._QueryString = querystring
        Me._Domain = domain
        Me._Directory = directory
    End Sub

    ''' <summary>
    ''' 名称
    ''' </summary>
    ''' <remarks></remarks>
    Private _Name As String
    ''' <summary>
    ''' Name is the key the collection's indexer and RemoveByKey match, ignoring case.
    ''' </summary>
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            Me._Name = value
        End Set
    End Property


    ''' <summary>
    ''' 地址
    ''' </summary>
    ''' <remarks></remarks>
    Private _Path As String
    Public Property Path() As String
        Get
            Return Me._Path
        End Get
        Set(ByVal value As String)
            Me._Path = value
        End Set
    End Property

    ''' <summary>
    ''' 表达式
    ''' </summary>
    ''' <remarks></remarks>
    Private _Pattern As String
    ''' <summary>
    ''' Pattern is used by GetItem as a regular expression against the lower-cased request path,
    ''' with default options, so uppercase letters in it never match.
    ''' </summary>
    Public Property Pattern() As String
        Get
            Return Me._Pattern
        End Get
        Set(ByVal value As String)
            Me._Pattern = value
        End Set
    End Property

    ''' <summary>
    ''' 页面
    ''' </summary>
    ''' <remarks></remarks>
    Private _Page As String
    Public Property Page() As String
        Get
            Return Me._Page
        End Get
        Set(ByVal value As String)
            Me._Page = value
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置转发的查询字符串。
    ''' </summary>
    ''' <remarks></remarks>
    Private _QueryString As String
    Public Property QueryString() As String
        Get
            Return Me._QueryString
        End Get
        Set(ByVal value As String)
            Me._QueryString = value
        End Set
    End Property

    ''' <summary>
    ''' 域名
    ''' </summary>
    ''' <remarks></remarks>
    Private _Domain As String
    ''' <summary>
    ''' Domain is also a regular expression. GetItem accepts a rule only when its first match covers
    ''' the whole lower-cased domain.
    ''' </summary>
    Public Property Domain() As String
        Get
            Return Me._Domain
        End Get
        Set(ByVal value As String)
            Me._Domain = value
        End Set
    End Property

    ''' <summary>
    ''' 目录
    ''' </summary>
    ''' <remarks></remarks>
    Private _Directory As String
    Public Property Directory() As String
        Get
            Return Me._Directory
        End Get
        Set(ByVal value As String)
            Me._Directory = value
        End Set
    End Property

    ''' <summary>
    ''' 重写为XML格式
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' The attribute names written here are the same seven the collection constructor requires,
        ' so the element reads back as one rule. The spaces around "pattern =" are valid XML.
        ' Directory goes through the property, which returns the same field.
        Return "<add domain=""" & System.Security.SecurityElement.Escape(Me._Domain) & """ name=""" & System.Security.SecurityElement.Escape(Me._Name) & """ path=""" & _
        System.Security.SecurityElement.Escape(Me._Path) & """ pattern = """ & System.Security.SecurityElement.Escape(Me._Pattern) & """  page=""" & _
        System.Security.SecurityElement.Escape(Me._Page) & """ querystring=""" & System.Security.SecurityElement.Escape(Me._QueryString) & """ directory=""" & System.Security.SecurityElement.Escape(Me.Directory) & """ />"
    End Function

End Class
