Imports Zenvanex.ComponentModel
Imports System.Configuration
Imports System.Web

Namespace Site

    ''' <summary>
    ''' 站点配置信息类
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class SiteInfo
        Inherits Xml.XmlInstance(Of Object)
        Implements Web.ICacheInstance
        Implements ISiteInfo

        ''' <summary>
        ''' 缓存键
        ''' </summary>
        ''' <remarks></remarks>
        Private Const _CacheName As String = "Zenvanex.Web.SiteInfo"

        ''' <summary>
        ''' 网站名称
        ''' </summary>
        Private _Name As String = ConfigurationManager.AppSettings("Name")

        ''' <summary>
        ''' 网站描述
        ''' </summary>
        Private _Description As String = ConfigurationManager.AppSettings("Description")

        ''' <summary>
        ''' 网站LOGO
        ''' </summary>
        Private _Logo As String = ConfigurationManager.AppSettings("Logo")

        ''' <summary>
        ''' 协议头
        ''' </summary>
        ''' <remarks></remarks>
        Private _Scheme As String = ConfigurationManager.AppSettings("Scheme")

        ''' <summary>
        ''' 主域名
        ''' </summary>
        Private _DomainRoot As String = ConfigurationManager.AppSettings("DomainRoot")

        ''' <summary>
        ''' 请求域名(用于请求某静态页面时将提交到的地址{不同的域名访问的页面是同一个页面})
        ''' 特定的情况会用到，一般情况下与主域名一致
        ''' </summary>
        ''' <remarks></remarks>
        Private _RequestDomain As String = ConfigurationManager.AppSettings("RequestDomain")

        ''' <summary>
        ''' 端口号
        ''' </summary>
        Private _Port As Integer = CInt(ConfigurationManager.AppSettings("Port"))

        ''' <summary>
        ''' 站点创建目录
        ''' </summary>
        ''' <remarks></remarks>
        Private _SiteRoot As String = ConfigurationManager.AppSettings("SiteRoot")

        ''' <summary>
        ''' 数据库类型
        ''' </summary>
        ''' <remarks></remarks>
        Private _DataType As SiteDataType

#Region " 属性 "

        ''' <summary>
        ''' 是否是调试站点
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DefaultValue(GetType(Boolean), "")> _
        <XmlAttribute()> _
        <System.ComponentModel.Category("外观")> _
        <System.ComponentModel.Description("")> _
        Public Property Debug() As Boolean
            Get
                ' Returns _Debug, which is filled from the Debug app setting each time a SiteInfo
                ' is built. GetInstance shares one instance through Application state, so a value
                ' set here is seen by every later caller of GetInstance.
                Return Me._Debug
            End Get
            Set(ByVal value As Boolean)
                Me._Debug = value
            End Set
        End Property
        ''' <summary>
        ''' VB runs instance field initializers inside the constructor right after MyBase.New, so
        ''' this setting is read from ConfigurationManager.AppSettings after the base has been given
        ''' AppSettings.config. CBool must accept the text (True, False or a number such as 0 or 1),
        ''' or construction throws InvalidCastException.
        ''' </summary>
        Private _Debug As Boolean = CBool(ConfigurationManager.AppSettings("Debug"))

        ''' <summary>
        ''' 语言名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlAttribute()> _
        <System.ComponentModel.Category("外观")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.DefaultValue(GetType(String), "")> _
        Public Property Language() As String
            Get
                Return Me._Language
            End Get
            Set(ByVal value As String)
                Me._Language = value
            End Set
        End Property
        ''' <summary>
        ''' The AppSettings indexer returns Nothing for an absent key, so a missing Language key
        ''' leaves this field Nothing; no fallback is applied here.
        ''' </summary>
        Private _Language As String = ConfigurationManager.AppSettings("Language")

        ''' <summary>
        ''' 皮肤
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DefaultValue(GetType(String), "")> _
        <System.ComponentModel.Category("外观")> _
        <XmlAttribute()> _
        <System.ComponentModel.Description("")> _
        Public Property Skin() As String
            Get
                Return Me._Skin
            End Get
            Set(ByVal value As String)
                Me._Skin = value
            End Set
        End Property
        ''' <summary>
        ''' Skin follows the same rule as Language: it holds raw text from its key, or Nothing if
        ''' the key is absent.
        ''' </summary>
        Private _Skin As String = ConfigurationManager.AppSettings("Skin")

        ''' <summary>
        ''' 主域名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlAttribute()> _
        <System.ComponentModel.DefaultValue(GetType(String), "")> _
        <System.ComponentModel.Category("外观")> _
        <System.ComponentModel.Description("")> _
        Public Property DomainRoot() As String Implements ISiteInfo.DomainRoot
            Get
                ' DomainRoot and RequestDomain are read from separate keys. Nothing in this class
                ' copies one into the other, so when they should match, both keys must be set.
                Return Me._DomainRoot
            End Get
            Set(ByVal value As String)
                Me._DomainRoot = value
            End Set
        End Property

        ''' <summary>
        ''' 网站名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DefaultValue(GetType(String), "")> _
        <System.ComponentModel.Category("外观")> _
        <System.ComponentModel.Description("")> _
        <XmlAttribute()> _
        Public Property Name() As String Implements ISiteInfo.Name
            Get
                ' Name, Description, Logo, DomainRoot, RequestDomain, Scheme, Port, SiteRoot and
                ' DataType also implement ISiteInfo, so code that holds only the interface reads
                ' these same fields. Debug, Language and Skin are reachable only through SiteInfo
                ' itself.
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

        ''' <summary>
        ''' 网站描述
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("外观")> _
        <XmlAttribute()> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.DefaultValue(GetType(String), "")> _
        Public Property Description() As String Implements ISiteInfo.Description
            Get
                Return Me._Description
            End Get
            Set(ByVal value As String)
                Me._Description = value
            End Set
        End Property

        ''' <summary>
        ''' 网站LOGO
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlAttribute()> _
        <System.ComponentModel.Category("外观")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.DefaultValue(GetType(String), "")> _
        Public Property Logo() As String Implements ISiteInfo.Logo
            Get
                Return Me._Logo
            End Get
            Set(ByVal value As String)
                Me._Logo = value
            End Set
        End Property

        ''' <summary>
        ''' 协议头
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlAttribute()> _
        <System.ComponentModel.Category("外观")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.DefaultValue(GetType(String), "")> _
        Public Property Scheme() As String Implements ISiteInfo.Scheme
            Get
                ' Scheme is kept exactly as the Scheme key gives it; it is not trimmed, checked or
                ' given a default here.
                Return Me._Scheme
            End Get
            Set(ByVal value As String)
                Me._Scheme = value
            End Set
        End Property

        ''' <summary>
        ''' 请求域名(用于请求某静态页面时将提交到的地址{不同的域名访问的页面是同一个页面})
        ''' 特定的情况会用到，一般情况下与主域名一致
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlAttribute()> _
        <System.ComponentModel.DefaultValue(GetType(String), "")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Category("外观")> _
        Public Property RequestDomain() As String Implements ISiteInfo.RequestDomain
            Get
                ' RequestDomain is returned unchanged from its own key and never falls back to
                ' DomainRoot.
                Return Me._RequestDomain
            End Get
            Set(ByVal value As String)
                Me._RequestDomain = value
            End Set
        End Property

        ''' <summary>
        ''' 端口号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("外观")> _
        <XmlAttribute()> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.DefaultValue(GetType(Integer), "")> _
        Public Property Port() As Integer Implements ISiteInfo.Port
            Get
                ' Returns the number CInt produced at construction. A Port setting of "8080" gives
                ' 8080, "8080.6" rounds to 8081, and text that is not numeric makes the field
                ' initializer throw InvalidCastException, so the constructor fails.
                Return Me._Port
            End Get
            Set(ByVal value As Integer)
                Me._Port = value
            End Set
        End Property

        ''' <summary>
        ''' 站点根目录名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlAttribute()> _
        <System.ComponentModel.Category("外观")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.DefaultValue(GetType(String), "")> _
        Public Property SiteRoot() As String Implements ISiteInfo.SiteRoot
            Get
                ' SiteRoot is raw text from the SiteRoot key; no path mapping or trailing-slash
                ' handling is done here.
                Return Me._SiteRoot
            End Get
            Set(ByVal value As String)
                Me._SiteRoot = value
            End Set
        End Property

        ''' <summary>
        ''' 数据库类型
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.DefaultValue(GetType(SiteDataType), "SqlServer")> _
        <System.ComponentModel.Category("外观")> _
        <XmlAttribute()> _
        Public Property DataType() As SiteDataType Implements ISiteInfo.DataType
            Get
                ' _DataType has no initializer. The DefaultValue attribute naming SqlServer only
                ' describes a default and does not assign one, so the field holds the enum's zero
                ' member until the setter runs.
                Return Me._DataType
            End Get
            Set(ByVal value As SiteDataType)
                Me._DataType = value
            End Set
        End Property
#End Region


        ''' <summary>
        ''' 构造函数
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Server.MapPath resolves the file from the site's virtual root "/". This needs a live
            ' HttpContext: with HttpContext.Current being Nothing, such as outside a request, this
            ' line throws NullReferenceException.
            MyBase.New(HttpContext.Current.Server.MapPath("/App_Data/Config/System/AppSettings.config"))
        End Sub

        ''' <summary>
        ''' 根节点名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property RootNodeName() As String
            Get
                ' RenderContents also passes this name to ToXml as the element name, so the
                ' written root element and this property stay the same.
                Return "appSettings"
            End Get
        End Property

        ''' <summary>
        ''' 重写输出函数
        ''' </summary>
        ''' <param name="writer"></param>
        ''' <remarks></remarks>
        Public Overrides Sub RenderContents(ByVal writer As System.Text.StringBuilder)
            ' Appends to the builder it is given and does not clear it. The caller owns the
            ' StringBuilder and any text already in it.
            writer.Append([Object].ToXml(Me, Me.RootNodeName))
        End Sub

        ''' <summary>
        ''' This is an explicit private implementation, so CacheName is visible only through
        ''' ICacheInstance. It returns the same key GetInstance uses, so both refer to the same
        ''' Application entry.
        ''' </summary>
        Private ReadOnly Property _CacheName1() As String Implements ICacheInstance.CacheName
            Get
                Return Site.SiteInfo._CacheName
            End Get
        End Property

        ''' <summary>
        ''' 用于防止多重访问同时实例(导致出错)的Object对象
        ''' </summary>
        ''' <remarks></remarks>
        Private Shared lockHelper As New Object

        ''' <summary>
        ''' 获取站点配置信息
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function GetInstance() As SiteInfo
            ' A call that finds no entry builds a SiteInfo under lockHelper and stores it in
            ' Application state. Later calls return the stored object, so property setters change
            ' one process-wide instance shared by all requests.
            If HttpContext.Current.Application(_CacheName) Is Nothing Then
                SyncLock lockHelper
                    HttpContext.Current.Application(_CacheName) = New SiteInfo()
                End SyncLock
            End If
            ' DirectCast throws InvalidCastException if anything other than a SiteInfo has been
            ' stored under this key.
            Return DirectCast(HttpContext.Current.Application(_CacheName), SiteInfo)
        End Function

    End Class
End Namespace
