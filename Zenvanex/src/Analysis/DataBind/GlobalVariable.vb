' Defines the shared pieces of the template data-binding layer. ISysTag is the tag-lookup contract
' that page items implement. XmlInstance(Of T) is a collection tied to an XML file: it loads the
' file when built, and Write later overwrites the same path with a root element that wraps each
' item's ToString text. TemplateName holds string template keys. TemplateType and CacheType give
' numeric modes, with alias groups so that names used by different callers resolve to the same
' number.
Imports Microsoft.VisualBasic
Imports System.Collections.ObjectModel
Namespace Analysis.DataBind
''' <summary>
''' Contract a page item exposes: the current record ID, an integer Type that an item may use to
''' pick a variant (HDChannels switches its sort order on it), paging values, and GetTagValue, which
''' turns a template tag name into the object bound in its place.
''' </summary>
Public Interface ISysTag
    Property ID() As String
    Property Type() As Integer
    Property Page() As Integer
    Function GetTagValue(ByVal tagName As String) As Object
    Property PageSize() As Integer
End Interface
''' <summary>
''' Collection whose backing file path is fixed at construction; subclasses pass the path to the
''' protected constructor, which loads it, and call Write to replace the file with the current
''' items.
''' </summary>
Public Class XmlInstance(Of T)
    Inherits Collection(Of T)
    ''' <summary>
    ''' File read by the constructor and overwritten by Write; it stays Nothing for instances made
    ''' through GetInstance.
    ''' </summary>
    Private _Path As String
    Private _XmlDocument As Global.System.Xml.XmlDocument
    ''' <summary>
    ''' Leaves _Path and _XmlDocument unset; only GetInstance can reach it.
    ''' </summary>
    Private Sub New()

    End Sub


    ''' <summary>
    ''' XmlDocument.Load throws when the file is missing or not well-formed XML, so no subclass
    ''' instance can be built over such a file; loading does not add anything to the collection
    ''' itself.
    ''' </summary>
    Protected Sub New(ByVal filePath As String)
        _Path = filePath
        _XmlDocument = New Global.System.Xml.XmlDocument
        _XmlDocument.Load(_Path)
    End Sub
    ''' <summary>
    ''' Element name is the runtime type name in lower case, so a subclass declared as Class Tags
    ''' writes &lt;tags&gt;; generic types get the arity suffix from GetType.Name, e.g.
    ''' XmlInstance`1 becomes xmlinstance`1.
    ''' </summary>
    Public Overridable ReadOnly Property RootNodeName() As String
        Get
            Return Me.GetType.Name.ToLower
        End Get
    End Property
    ''' <summary>
    ''' Exposes the loaded document to subclasses only; Write never reads it, so edits made to it
    ''' are saved only if they are also reflected in the items.
    ''' </summary>
    Protected ReadOnly Property XmlDocument() As Global.System.Xml.XmlDocument
        Get
            Return _XmlDocument
        End Get
    End Property

    ''' <summary>
    ''' The whole text is built in memory before the file is opened, so an exception thrown by
    ''' RenderContents leaves the existing file untouched.
    ''' </summary>
    Public Sub Write()
        Dim writer As New Text.StringBuilder
        writer.AppendLine("<?xml version=""1.0"" encoding=""utf-8"" ?>")
        RenderContents(writer)
        ' FileMode.Create truncates an existing file or creates a new one, so earlier content is
        ' replaced, never appended to.
        Using stream As New System.IO.FileStream(_Path, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            ' Encoding.UTF8.GetBytes emits no byte-order mark, so the file starts directly with
            ' the declaration naming utf-8.
            Dim data() As Byte = System.Text.Encoding.UTF8.GetBytes(writer.ToString)
            stream.Write(data, 0, data.Length)
            stream.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Each item's ToString is written verbatim on its own line, so items must render themselves as
    ''' well-formed XML fragments with their own escaping; with no items the output is just the
    ''' opening and closing root tags.
    ''' </summary>
    Public Overridable Sub RenderContents(ByVal writer As Text.StringBuilder)
        writer.AppendLine("<" & RootNodeName & ">")
        For Each item As T In Me.Items
            writer.AppendLine(item.ToString)
        Next
        writer.AppendLine("</" & RootNodeName & ">")
    End Sub

    ''' <summary>
    ''' Returns an instance with no path and no loaded document, usable as a plain in-memory
    ''' collection.
    ''' </summary>
    Public Shared Function GetInstance() As XmlInstance(Of T)
        Return New XmlInstance(Of T)
    End Function
End Class

''' <summary>
''' Most keys are lowercase, but allPinot, allhdList, ChanList and AmlList keep mixed case, so any
''' case-sensitive comparison must use them exactly as written.
''' </summary>
Public Structure TemplateName
    Private t As String
    Public Const Index As String = "index"
    Public Const HdIndex As String = "hdindex"
    Public Const All As String = "all"
    Public Const AllHD As String = "allhd"
    Public Const Player As String = "player"
    Public Const HdPlayer As String = "hdplayer"
    Public Const Albums As String = "albums"
    Public Const AlbumTempName As String = "album"
    Public Const AlbumsHD As String = "albumshd"
    Public Const AlbumHD As String = "albumhd"
    Public Const Channels As String = "channels"
    ''' <summary>
    ''' The constant named ChannelsHD holds hdchannels, the word order of the TemplateType member
    ''' HDChannels rather than of its own name.
    ''' </summary>
    Public Const ChannelsHD As String = "hdchannels"
    Public Const List As String = "list"
    Public Const HdList As String = "hdlist"
    Public Const UserHome As String = "userhome"
    Public Const Login As String = "login"
    Public Const Register As String = "register"
    Public Const Help As String = "help"
    Public Const Search As String = "search"
    Public Const Clause As String = "clause"
    Public Const ForgetPassword As String = "forgetpassword"
    Public Const ContactUs As String = "contactus"
    Public Const Ad As String = "ad"
    Public Const Duty As String = "duty"
    Public Const Services As String = "services"
    Public Const SiteMap As String = "sitemap"
    Public Const AboutUs As String = "aboutus"
    Public Const allPinot As String = "allPinot"
    Public Const allhdList As String = "allhdList"
    Public Const ChanList As String = "ChanList"
    Public Const AmlList As String = "AmlList"
End Structure
End Namespace
Namespace Output.Items
    ''' <summary>
    ''' Members from Index to MicroBlogList take consecutive values from 0 (Index 0, HDIndex 1,
    ''' Channel 2, HDChannel 3, Player 4, and so on), and every later member is an alias reusing one
    ''' of them; e.g. VedioPlayer and Media_Media_Page both equal Player, 4. Inserting a primary
    ''' member anywhere but after MicroBlogList shifts every following number and its aliases. Since
    ''' several names share a value, ToString on a value may return any of them, so compare values,
    ''' not names.
    ''' </summary>
    Public Enum TemplateType
        Index
        HDIndex
        Channel
        HDChannel
        Player
        HDPlayer
        UserHome
        Albums
        Album
        All
        Channels
        AllHD
        HDChannels
        AlbumsHD
        AlbumHD
        Login
        Register
        Search
        Help
        Clause
        ForgetPassword
        ContactUs
        Ad
        Duty
        Services
        SiteMap
        AboutUs
        allPinot
        allhdList
        ChanList
        AmlList
        Custem
        ' Pages of CacheHtml's AllOtherSystem and ALLALL buttons, published through the generic branch.
        Special
        SpecialContent
        NewsList
        News
        CommentList
        Picture
        PicturesList
        Pictures
        Live
        Column
        Music
        MusicPlay
        Link
        MicroBlogList
        ' The names Cache_New's cases use.
        首页 = Index
        高清首页 = HDIndex
        大班播放频道 = Channel
        高清播放频道 = HDChannel
        普通播放器 = Player
        高清播放器 = HDPlayer
        用户首页 = UserHome
        专辑 = Albums
        专辑视频列表 = Album
        全部视频列表 = All
        大班播放频道列表 = Channels
        高清全部视频列表 = AllHD
        高清播放频道列表 = HDChannels
        高清专辑列表 = AlbumsHD
        高清专辑视频列表 = AlbumHD
        登录 = Login
        注册 = Register
        搜索 = Search
        帮助 = Help
        服务条款 = Clause
        忘记密码 = ForgetPassword
        联系我们 = ContactUs
        快速邮寄广告投放表单 = Ad
        快速邮寄新闻线索表单 = Duty
        相关业务 = Services
        网站地图 = SiteMap
        关于我们 = AboutUs
        全服点击排行榜调取页面 = allPinot
        全服高清点击排行榜 = allhdList
        频道视频点击排行榜 = ChanList
        ' The names the web site (006) uses.
        VedioList = Channel
        ''' <summary>
        ''' HDList maps to HDChannel, although TemplateName.HdList is a separate key.
        ''' </summary>
        HDList = HDChannel
        VedioPlayer = Player
        Media_Media_Page = Player
        UserIndex = UserHome
        AlbumList = Albums
        _HDAlbumsList = AlbumsHD
        HDAlbum = AlbumHD
        ChannelsList = Channels
        HDChannelsList = HDChannels
        AllVedioList = All
        HDAllVedioList = AllHD
        HD_Index = HDIndex
        Home_Index = Index
    End Enum

    ''' <summary>
    ''' Three modes valued 0, 1 and 2; the aliases reuse them, so ByDate and ByDateTime are both
    ''' ByTimeSpan (2), and ByChannel is ByChannelID (1).
    ''' </summary>
    Public Enum CacheType
        All
        ByChannelID
        ByTimeSpan
        ' The names Cache_New (ByChannel, ByDateTime) and the web site (Nothing, ByDate) use.
        ByChannel = ByChannelID
        ByDateTime = ByTimeSpan
        ''' <summary>
        ''' Brackets are needed because Nothing is a VB keyword; the member equals All, 0.
        ''' </summary>
        [Nothing] = All
        ByDate = ByTimeSpan
    End Enum
End Namespace
