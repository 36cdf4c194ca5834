Imports Microsoft.VisualBasic
Namespace Analysis.DataBind.Items
''' <summary>
''' Fixed site paths for templates. Static pages sit under HtmlRoot, member pages under MemberRoot,
''' and list pages come from the Cache_New path builders.
''' </summary>
Public Class PathCollection
    Const _CacheName As String = "Zenvanex.Output.PathCollection"
    Shared lockHelper As New Object

    Public Sub New()
        lockHelper = New Object
    End Sub

    ''' <summary>
    ''' Needs a current HttpContext. Reuses the instance stored in Application state under
    ''' _CacheName and creates it on first use.
    ''' </summary>
    Public Shared Function GetInstance() As PathCollection
        If System.Web.HttpContext.Current.Application(_CacheName) Is Nothing Then
            SyncLock lockHelper
                System.Web.HttpContext.Current.Application(_CacheName) = New PathCollection
            End SyncLock
        End If
        Return System.Web.HttpContext.Current.Application(_CacheName)
    End Function

    Public Shared ReadOnly Property HtmlRoot() As String
        Get
            Return "/html/"
        End Get

    End Property

    Public Shared ReadOnly Property MemberRoot() As String
        Get
            Return "/My/"
        End Get

    End Property

    Public Shared ReadOnly Property CSSRoot() As String
        Get
            ' "/html/" & "Skins/default/" gives "/html/Skins/default/".
            Return PathCollection.HtmlRoot & "Skins/default/"
        End Get

    End Property

    Public Shared ReadOnly Property Index() As String
        Get
            ' Each static page is HtmlRoot plus a file name, e.g. "/html/default.htm". Changing
            ' HtmlRoot moves all of them.
            Return PathCollection.HtmlRoot & "default.htm"
        End Get

    End Property

    Public Shared ReadOnly Property HDIndex() As String
        Get
            ' HD pages live in a subfolder, giving "/html/hd/default.htm".
            Return PathCollection.HtmlRoot & "hd/default.htm"
        End Get

    End Property

    Public Shared ReadOnly Property Login() As String
        Get
            Return PathCollection.HtmlRoot & "login.htm"
        End Get

    End Property

    Public Shared ReadOnly Property Register() As String
        Get
            Return PathCollection.HtmlRoot & "register.htm"
        End Get

    End Property

    Public Shared ReadOnly Property Help() As String
        Get
            Return PathCollection.HtmlRoot & "help.htm"
        End Get

    End Property

    Public Shared ReadOnly Property Search() As String
        Get
            Return PathCollection.HtmlRoot & "search.htm"
        End Get

    End Property

    Public Shared ReadOnly Property AboutUs() As String
        Get
            Return PathCollection.HtmlRoot & "aboutus.htm"
        End Get

    End Property

    Public Shared ReadOnly Property SiteMap() As String
        Get
            Return PathCollection.HtmlRoot & "sitemap.htm"
        End Get

    End Property

    Public Shared ReadOnly Property Services() As String
        Get
            Return PathCollection.HtmlRoot & "services.htm"
        End Get

    End Property

    Public Shared ReadOnly Property Duty() As String
        Get
            Return PathCollection.HtmlRoot & "duty.htm"
        End Get

    End Property

    Public Shared ReadOnly Property Clause() As String
        Get
            Return PathCollection.HtmlRoot & "clause.htm"
        End Get

    End Property

    Public Shared ReadOnly Property Ad() As String
        Get
            Return PathCollection.HtmlRoot & "ad.htm"
        End Get

    End Property

    Public Shared ReadOnly Property ContactUs() As String
        Get
            Return PathCollection.HtmlRoot & "contactus.htm"
        End Get

    End Property

    Public Shared ReadOnly Property ForgetPassword() As String
        Get
            Return PathCollection.HtmlRoot & "forgetpassword.htm"
        End Get

    End Property

    Public Shared ReadOnly Property Channels() As String
        Get
            ' Built by Cache_New on every read. The HD variants below differ only by passing True
            ' as the first argument.
            Return Output.Items.Cache_New.GetChannelsPath(False, 0, 1)
        End Get
    End Property

    Public Shared ReadOnly Property Albums() As String
        Get
            Return Output.Items.Cache_New.GetAlbumsPath(False, 0, 1)
        End Get
    End Property

    Public Shared ReadOnly Property HDChannels() As String
        Get
            Return Output.Items.Cache_New.GetChannelsPath(True, 0, 1)
        End Get
    End Property

    Public Shared ReadOnly Property HDAlbums() As String
        Get
            Return Output.Items.Cache_New.GetAlbumsPath(True, 0, 1)
        End Get
    End Property

    Public Shared ReadOnly Property All() As String
        Get
            ' Here the HD flag is the second argument, unlike in the channel and album path
            ' builders.
            Return Output.Items.Cache_New.GetAllVediosPath(0, False, 1)
        End Get

    End Property

    Public Shared ReadOnly Property HDAll() As String
        Get
            Return Output.Items.Cache_New.GetAllVediosPath(0, True, 1)
        End Get
    End Property


    ''' <summary>
    ''' Declared without As, so the property type is Object. The value is "/My/Member.aspx".
    ''' </summary>
    Public Shared ReadOnly Property MemberCenter()
        Get
            Return MemberRoot & "Member.aspx"
        End Get
    End Property

    Public Shared ReadOnly Property Upload() As String
        Get
            Return MemberRoot & "UploadList.aspx"
        End Get
    End Property

    ''' <summary>
    ''' Record maps to upload.aspx, while Upload maps to uploadlist.aspx.
    ''' </summary>
    Public Shared ReadOnly Property Record() As String
        Get
            Return MemberRoot & "upload.aspx"
        End Get
    End Property

    Public Shared ReadOnly Property UploadImg() As String
        Get
            ' Follows CSSRoot, e.g. "/html/Skins/default/images/top_an2.gif".
            Return CSSRoot & "images/top_an2.gif"
        End Get
    End Property

    Public Shared ReadOnly Property RecordImg() As String
        Get
            Return CSSRoot & "images/top_an1.gif"
        End Get
    End Property

End Class
End Namespace
