Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports ZenvaNex
Imports Zenvanex.Web
Imports Zenvanex.Web.Controls
Imports System.Configuration
Imports Zenvanex.BLL.Media
Imports Zenvanex.BLL.Convert
Imports Zenvanex.BLL.User
Imports Zenvanex.BLL.HDMedia
Partial Public Class Upload2
    Inherits UserPage
    ''' <summary>
    ''' Set only by DataBind on the first request; on postbacks it stays False, so Save reads the
    ''' isHd query string itself instead.
    ''' </summary>
    Public isHd As Boolean

    Private _enableAutenticated As Boolean = True
    ''' <summary>
    ''' The backing field is never changed in this class, so this override always reports True.
    ''' </summary>
    Public Overrides ReadOnly Property EnableAutenticated() As Boolean
        Get
            Return _enableAutenticated
        End Get
    End Property

    ''' <summary>
    ''' Picked in Page_Load. FileUpload_Load takes its Domain and Save takes its ID, so neither can
    ''' run before Page_Load has set it.
    ''' </summary>
    Private _Server As BLL.Server.Server
    ''' <summary>
    ''' Set in Page_PreInit from the "t" query value, before DataBind and Save read it.
    ''' </summary>
    Protected _Type As MediaType  'default 0 视频 | 2 =音频
    Protected TypeName As String

    ''' <summary>
    ''' This default text applies to video uploads; DataBind replaces it when the page is in audio
    ''' mode.
    ''' </summary>
    Protected FormatText As String = "·支持最大不超过200M<br>·支持的音视频格式有 .wmv .wm .wma .wav .asf .asx .3gp .mp3 .mp4 .m4v .rm .ra<br>&nbsp;&nbsp;.rmvb .ram .mpg .mpeg .mpe .vob .mov .avi .flv<br>·此处只允许上传符合支持格式的音视频文件"


    ''' <summary>
    ''' An exception stops the page when no file server is returned. The first request fills the
    ''' form, and every postback goes to Save, including the empty-argument postback from __goBack.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _Server = Zenvanex.BLL.Server.Provider.Servers.GetFileServer("")
        If _Server Is Nothing Then
            Throw New Exception("文件服务器未启动！ 不能上传文件！请联系管理员！")
        End If
        If Not IsPostBack Then
            DataBind()
        Else
            Save()
        End If
    End Sub
    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        _Type = MediaType.Vidoe
        ' Only "t=a", in any letter case, selects audio; an absent or other value keeps video.
        If Not String.IsNullOrEmpty(Request.QueryString("t")) AndAlso Request.QueryString("t").ToLower = "a" Then _Type = MediaType.Audio
    End Sub

    ''' <summary>
    ''' Each dropdown starts with a "none" entry whose value is Guid.Empty. Save parses every
    ''' selection with New Guid, so this entry must stay a valid GUID string.
    ''' </summary>
    Private Sub DataBind()
        '加载专辑 频道
        Dim hdText = Request.QueryString("isHd")
        ' Any value other than empty or "false" (case-insensitive) counts as HD; for example, "1"
        ' makes isHd True.
        isHd = Not (ZenvaNex.String.IsNullOrEmpty(hdText) OrElse hdText.ToLower = "false")

        If isHd Then
            Dim dt = Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService.SelectAllInstance
            Dim item As New ListItem
            item.Text = "不选择专辑"
            item.Value = Guid.Empty.ToString

            selAlbum.Items.Add(item)

            ' Rows must provide "Name" and "ID" columns; ID becomes the option value that Save
            ' later parses as a GUID.
            For Each row In DirectCast(dt.Rows, IEnumerable)
                Dim lst As New ListItem
                lst.Text = row("Name")
                lst.Value = row("ID").ToString
                selAlbum.Items.Add(lst)
            Next

            Dim dt2 = Zenvanex.BLL.HDMediaChannels.Provider.HDMediaChannelsService.SelectAllInstance
            Dim item2 As New ListItem
            item2.Text = "不选择频道"
            item2.Value = Guid.Empty.ToString

            selChannel.Items.Add(item2)
            For Each row In DirectCast(dt2.Rows, IEnumerable)
                Dim lst As New ListItem
                lst.Text = row("Name")
                lst.Value = row("ID").ToString
                selChannel.Items.Add(lst)
            Next

        Else


            Dim dt = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService.SelectAllInstance
            Dim item As New ListItem
            item.Text = "不选择专辑"
            item.Value = Guid.Empty.ToString

            selAlbum.Items.Add(item)

            For Each row In DirectCast(dt.Rows, IEnumerable)
                Dim lst As New ListItem
                lst.Text = row("Name")
                lst.Value = row("ID").ToString
                selAlbum.Items.Add(lst)

            Next

            Dim dt2 = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance
            Dim item2 As New ListItem
            item2.Text = "不选择频道"
            item2.Value = Guid.Empty.ToString

            selChannel.Items.Add(item2)
            For Each row In DirectCast(dt2.Rows, IEnumerable)
                Dim lst As New ListItem
                lst.Text = row("Name")
                lst.Value = row("ID").ToString
                selChannel.Items.Add(lst)
            Next

        End If


        ' Audio mode changes the name label, the format notice and the button image; video keeps
        ' the default FormatText.
        If _Type = MediaType.Audio Then
            TypeName = "音频名称"
            FormatText = "·支持最大不超过200M<br>·支持的音频格式有 .wmv .wm .wma .wav .asf .asx .3gp .mp3 .mp4 .m4v .rm .ra<br>&nbsp;&nbsp;.rmvb .ram .mpg .mpeg .mpe .vob .mov .avi .flv<br>·此处只允许上传符合支持格式的视频文件"
            ImageButton1.ImageUrl = "/html/Skins_User/default/images/upload_an2.gif"
        Else
            TypeName = "视频名称"
            ImageButton1.ImageUrl = "/html/Skins_User/default/images/upload_an.gif"
        End If

    End Sub

    ''' <summary>
    ''' Child control Load runs after the page Load, so _Server is already set here.
    ''' </summary>
    Protected Sub FileUpload_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileUpload.Load
        FileUpload.ServerUrl = _Server.Domain
        Dim url = Request.Url
        FileUpload.ReturnUrl = url.Scheme & "://" & url.DnsSafeHost & ":" & url.Port & "/Upload.axd"
        ' __doSubmit posts the uploaded file list as the event argument, which Save reads.
        ' __goBack posts an empty argument, which Save ignores.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "DoSubmit", "function __doSubmit(files){__doPostBack('aspnetForm',files);}", True)
        ClientScript.RegisterClientScriptBlock(Me.GetType, "GoBack", "function __goBack(){__doPostBack('aspnetForm','');}", True)

        '没有自动上传 可以有个 button 上面显示上传 
        '需要用户点击开始有个一启动的代码段
        ImageButton1.Attributes.Add("onclick", "Zenvanex.Web.Controls.FileUploads.Item('" & FileUpload.ClientID & "').Submit();return false;")

        '如果不是管理员调试用户，不可以上传多文件！
        If Not Zenvanex.Web.Page.__AdminDebug Then FileUpload.Multiline = Me.User.IsManager Else FileUpload.Multiline = True

    End Sub

    ''' <summary>
    ''' Reads the form fields and saves one media record per uploaded file. For normal media it also
    ''' builds the play page, and for video it queues a conversion. It awards points for each file,
    ''' then regenerates the index pages. It ends by redirecting with a success or failure message.
    ''' </summary>
    Private Sub Save()
        '获取客户端传来的文件名
        Dim fileNameList = Me.PostEventArgument '文件名称列表，可以是多个
        ' An empty argument comes from __goBack, so nothing is saved or redirected.
        If ZenvaNex.String.IsNullOrEmpty(fileNameList) Then
            '什么都不做吧；
            Exit Sub
        End If
        ' The fields are read from Request.Form by their posted names, which are prefixed with the
        ' master and placeholder IDs, so the controls' own IDs are not needed.
        Dim clientid = Master.ClientID & IdSeparator & Master.FindControl("ContentPlaceHolder1").ID & IdSeparator '防止控件ID发生变化
        Dim username As String = Me.User.Identity.Name
        ' In admin debug mode, the records belong to the configured admin name instead of the
        ' logged-in user.
        If Zenvanex.Web.Page.__AdminDebug Then username = Zenvanex.Web.Page.__AdminName

        ' The same name, tags, detail, channel and album apply to every file in the batch.
        Dim name As String = Request.Form(clientid & "txtName")
        Dim tags As String = Request.Form(clientid & "txtTag")
        Dim describe As String = Request.Form(clientid & "txtDetail")
        Dim channelID As String = Request.Form(clientid & "selChannel")
        Dim AlbumID As String = Request.Form(clientid & "selAlbum")


        ' Browsers post a checked checkbox as "on" and omit an unchecked one, so a missing key
        ' means False.
        Dim fDownload As Boolean = IIf(Request.Form(clientid & "chkDownload") IsNot Nothing AndAlso Request.Form(clientid & "chkDownload") = "on", True, False)
        Dim userBest As Boolean = IIf(Request.Form(clientid & "chkUserBest") IsNot Nothing AndAlso Request.Form(clientid & "chkUserBest") = "on", True, False)
        Dim userTop As Boolean = IIf(Request.Form(clientid & "chkUserTop") IsNot Nothing AndAlso Request.Form(clientid & "chkUserTop") = "on", True, False)
        Dim hdUpload As Boolean
        ' A non-empty value goes through VB's string-to-Boolean conversion, so "true" or "false"
        ' are the values that map directly.
        If String.IsNullOrEmpty(Request.QueryString("isHd")) Then
            hdUpload = False
        Else
            hdUpload = Request.QueryString("isHd")
        End If
        '将每个文件放到数据库中
        Dim pk As New Output.Items.Cache_New
        ' Each entry is split on '.': for "298349238492.swf.3947294835", FileName is
        ' "298349238492", FileExt is ".swf", and later pieces are ignored.
        Dim files = fileNameList.Split(",")    '文件格式 298349238492.swf.3947294835. 
        ' The first failure ends the loop; files saved before it remain stored.
        Dim suc As Boolean = True
        Dim msg As String
        For Each _fileName In files
            If Not suc Then Exit For
            Dim strs = _fileName.Split(".")

            Dim media As IMedia
            '视频和高清是分开的
            If hdUpload Then
                ' HD and normal media use separate providers for creating, lookup and storage.
                media = ZenvaNex.BLL.HDMedia.Provider.NewHDMedia()
            Else
                media = BLL.Media.Provider.NewMedia()
            End If
            With media
                '设置媒体的文件名和扩展名
                .FileName = strs(0)
                .FileExt = "." & strs(1)
                .UserName = username
                .ServerID = _Server.ID
                .MediaType = _Type
                .Name = name
                ' New Guid throws when the posted value is not GUID text; the "none" entry yields
                ' Guid.Empty.
                .ChannelID = New Guid(channelID)
                .AlbumID = New Guid(AlbumID)
                .Tag = tags
                .UserBest = userBest
                .UserTop = userTop
                .Download = fDownload
                .Detail = describe
                .IsApproved = CBool(WebConfigurationManager.AppSettings("MeidaIsApproved"))
            End With
            Dim mediaFinal As IMedia
            '保存未知到Media
            If hdUpload Then
                suc = BLL.HDMedia.Provider.HDMedias.CreateInstance(media)
                If Not suc Then
                    msg = "新增视频失败"
                    Exit For
                End If
                ' The record is read back by file name, extension, user and server to obtain the
                ' stored ID, ID2, UploadDate and MediaType used below.
                mediaFinal = BLL.HDMedia.Provider.HDMedias.GetMediaByFileName(media.FileName, media.FileExt, media.UserName, media.ServerID.ToString)
                If mediaFinal Is Nothing Then
                    msg = "获取视频失败"
                    suc = False
                    Exit For
                End If

            Else
                suc = BLL.Media.Provider.Medias.CreateInstance(media)
                If Not suc Then
                    msg = "新增视频失败"
                    Exit For
                End If
                mediaFinal = BLL.Media.Provider.Medias.GetMediaByFileName(media.FileName, media.FileExt, media.UserName, media.ServerID.ToString)
                If mediaFinal Is Nothing Then
                    msg = "获取视频失败"
                    suc = False
                    Exit For
                End If

                '处理hmtl页面生成，其他直接生成首页了，不等转换完成发布
                pk.ID = mediaFinal.ID
                ' Only normal media gets its play page generated now, before conversion finishes;
                ' the HD branch skips this step.
                suc = pk.CacheHtmlSingle(Output.Items.TemplateType.Media_Media_Page)
                If Not suc Then
                    msg = "生成播放页面失败 ID：" & mediaFinal.ID
                    Exit For

                End If


            End If

            '添加到转换表
            If _Type = MediaType.Vidoe Then
                ' Only video uploads get a conversion entry. The thumbnail time falls back to 3
                ' when the field is missing or not numeric.
                Dim second = Request.Form(clientid & "second")
                If String.IsNullOrEmpty(second) OrElse Not IsNumeric(second) Then second = 3
                Dim mcvt As MediaConvert = BLL.Convert.Provider.NewMediaConvert()
                With mcvt
                    .CurrentExt = mediaFinal.FileExt
                    .FileName = mediaFinal.FileName
                    ' The conversion entry is keyed by the media's ID2, not its ID.
                    .ID = mediaFinal.ID2
                    .IsConverted = 0
                    .ServerID = _Server.ID
                    .UploadDate = mediaFinal.UploadDate
                    .ConvertIndex = -1
                    .Type = 0
                    .MediaType = mediaFinal.MediaType

                    .ImageTime = second
                    .IsHD = hdUpload
                End With
                BLL.Convert.Provider.MediaConverts.Data = mcvt
                suc = BLL.Convert.Provider.MediaConverts.CreateInstance(mcvt)
                If Not suc Then
                    msg = "新增视频转换失败"
                    Exit For
                End If

            End If
            '添加积分 约定
            'sc_point_config 的  UploadPoint
            Dim point = ConfigurationManager.AppSettings("UploadPoint".ToLower)
            ' A missing or non-numeric setting gives 5 points, and the points are added once for
            ' every file that reaches this step.
            If Not IsNumeric(point) Then point = 5
            BLL.User.Provider.Users.UpdatePointByUserName(mediaFinal.UserName, point)

        Next
        ' After any failure, no index pages are regenerated and the code jumps straight to the
        ' failure redirect.
        If Not suc Then GoTo 出错

        If hdUpload Then
            ' The HD index is rebuilt only for HD batches; the home index below is rebuilt for
            ' every successful batch.
            suc = pk.CacheHtmlSingle(Output.Items.TemplateType.HD_Index)
            If Not suc Then
                msg = "生成高清首页失败"
                GoTo 出错
            End If
        End If
        '生成首页，上传完成介绍页
        suc = pk.CacheHtmlSingle(Output.Items.TemplateType.Home_Index)
        If Not suc Then
            msg = "生成首页失败"
        End If
出错:
        ' On failure the page redirects to its own URL, so the query string keeps the media type
        ' and HD choice for a retry.
        If suc Then
            MsgBox.ShowAndRedirect(Page, Page.GetType, "上传成功!", "MyUserVideos.aspx")
        Else
            MsgBox.ShowAndRedirect(Page, Page.GetType, "上传失败!", Request.Url.ToString)

        End If
    End Sub


End Class
