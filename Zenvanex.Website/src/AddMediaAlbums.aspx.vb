' Creates a new media album from an admin form and saves it through the album service. Page_Load
' fills the channel list on the first request only, and sets userName from the debug admin name or
' the signed-in identity. On submit, AddAbdums checks the fields in a fixed order and stops at the
' first failure, leaving the reason in msg. The click handler adds msg to the failure alert, or
' redirects to the album list on success. The uploader's select script copies the chosen file path
' into the image URL box that validation requires.
Imports Zenvanex.BLL.MediaAlbums
Partial Public Class AddMediaAlbums
    Inherits Zenvanex.Web.ManagePage
    Private hdAdbumsService As MediaAlbumsService = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService
    Dim userName As String
    Dim msg As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Call Me.ChanDateBind()
        End If
        If Zenvanex.Web.Page.__AdminDebug Then
            userName = Zenvanex.Web.Page.__AdminName
        Else
            userName = Page.User.Identity.Name
        End If

    End Sub


    ''' <summary>
    ''' Checks run in this order: empty name, empty user name, empty image path, a name already used
    ''' in the selected channel, then an unknown user. On success it builds an album with a fresh
    ''' Guid, zeroed counters and the current time, and returns what the service's create call
    ''' returns.
    ''' </summary>
    Protected Function AddAbdums() As Boolean

        Dim AlbName As String = txtAlbName.Text, chan As String, MAbdum As Zenvanex.BLL.MediaAlbums.MediaAlbums
        userName = txtUserName.Text
        If ZenvaNex.String.IsNullOrEmpty(AlbName) Then
            msg = "专辑名不能为空!"
            Return False
        End If


        If ZenvaNex.String.IsNullOrEmpty(userName) Then
            msg = "用户名不能为空!"
            Return False
        End If
        Dim imgUrl As String = txtImgUrl.Text
        If ZenvaNex.String.IsNullOrEmpty(imgUrl) Then
            msg = "专辑图片路径不能为空!"
            Return False
        End If


        chan = rpdChan.SelectedValue
        ' The name only has to be unique within the selected channel, so the same name can exist
        ' in a different channel.
        If Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService.ExistByName(AlbName, chan, "") Then
            msg = "专辑名(" & AlbName & ")在频道(" & rpdChan.SelectedItem.Text & ")中已经存在!"
            Return False
        End If

        ' Zero matching user rows means the typed user name does not exist.
        If Me.getCountUser(userName) < 1 Then
            msg = "该用户不存在"
            Return False
        End If


        MAbdum = Zenvanex.BLL.MediaAlbums.Provider.NewMediaAlbums()
        MAbdum.ID = Guid.NewGuid
        ' chan is the ID field bound in ChanDateBind, so it should parse as a Guid. A value that
        ' is not a Guid makes New Guid throw FormatException instead of returning False.
        MAbdum.ChannelID = New Guid(chan)
        MAbdum.Name = AlbName
        MAbdum.UserName = userName
        MAbdum.ImageUrl = imgUrl
        MAbdum.Detail = txtDetail.Text
        MAbdum.Tag = txtTag.Text
        MAbdum.IsApproved = IsApproved.SelectedValue
        MAbdum.IsBest = IsBest.SelectedValue
        MAbdum.TotalView = 0
        MAbdum.TodayUpdate = 0
        MAbdum.YestodayUpdate = 0
        MAbdum.WeekUpdate = 0
        MAbdum.MonthUpdate = 0
        MAbdum.CreateDate = DateTime.Now
        MAbdum.LastUpdate = DateTime.Now
        MAbdum.FileCount = 0
        MAbdum.NewCount = 0

        ' The service acts on its Data property, so Data must be assigned before CreateInstance is
        ' called.
        hdAdbumsService.Data = MAbdum
        Return hdAdbumsService.CreateInstance()


    End Function

    ''' <summary>
    ''' Lists every channel, showing its Name and posting back its ID. It runs only on the first
    ''' request because view state keeps the items across postbacks.
    ''' </summary>
    Protected Sub ChanDateBind()
        rpdChan.DataSource = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance()
        rpdChan.DataTextField = "Name"
        rpdChan.DataValueField = "ID"
        rpdChan.DataBind()
    End Sub

    Protected Sub btnSumbit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSumbit.Click
        Dim isSuccess As Boolean = False
        isSuccess = AddAbdums()
        If isSuccess = True Then
            Call Zenvanex.Web.MsgBox.ShowAndRedirect(Page, Me.GetType(), "添加成功！", "MediaAlbumsList.aspx")
        Else
            Call Zenvanex.Web.MsgBox.Show(Page, Me.GetType(), "添加失败！" & msg)
        End If
    End Sub

    ''' <summary>
    ''' Cancel and select both run the script returned for "page-uploader". Delete posts back to
    ''' UploaderPanel with the item in place of {0}. Select writes the item into txtImgUrl.
    ''' </summary>
    Protected Sub Uploader_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Uploader.Init

        Me.Uploader.CancelScript = Me.RemoveFullScreenEventReference("page-uploader")
        Me.Uploader.DeleteItemScript = Page.ClientScript.GetPostBackClientHyperlink(Me.UploaderPanel, "{0}")
        Me.Uploader.SelectItemScript = "Zenvanex.$('" & txtImgUrl.ClientID & "').value='{0}';" & Me.RemoveFullScreenEventReference("page-uploader") & ";"


    End Sub

    ''' <summary>
    ''' Builds one equality condition on UserName with no logical joiner and returns the count of
    ''' matching users.
    ''' </summary>
    Public Function getCountUser(ByVal userName As String) As Integer
        Dim N As New ArrayList()
        N.Add(New DAL.SqlWhereParam("UserName", userName, DAL.SqlWhereType.Equal, DAL.LogicType.None))
        Return Zenvanex.BLL.User.Provider.Users.GetCount(N)
    End Function

End Class
