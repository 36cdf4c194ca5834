Imports Zenvanex.BLL.MediaAlbums
Imports Zenvanex.BLL.HDMediaAlbums
Imports Zenvanex.BLL.MediaChannels
Imports Zenvanex.BLL.HDMediaChannels
Imports Zenvanex.BLL

Partial Public Class MyAlbumAdd
    Inherits Zenvanex.Web.UserPage

    Private hdId As Guid
    ''' <summary>
    ''' The interface type lets one field hold either an HD or a standard album object, whichever
    ''' AddAlbums chooses from chkIsHD.
    ''' </summary>
    Private hdAlbum As Zenvanex.BLL.MediaAlbums.IMediaAlbums
    ''' <summary>
    ''' This is set on every load. Page_Load runs before postback event handlers, so AddAlbums
    ''' always sees it.
    ''' </summary>
    Private UserName As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If __AdminDebug Then
            UserName = __AdminName
        Else
            UserName = User.Identity.Name
        End If

        ' The channel list is bound only on the first request. Later, chkIsHD_CheckedChanged
        ' rebinds it to match the album kind.
        If Not IsPostBack Then
            ChanDateBind()
        End If
    End Sub

    Protected Sub AddAlbums()
        Dim addHdAlm As Boolean = chkIsHD.Checked
        If addHdAlm Then
            hdAlbum = Zenvanex.BLL.HDMediaAlbums.Provider.NewHDMediaAlbums
        Else
            hdAlbum = Zenvanex.BLL.MediaAlbums.Provider.NewMediaAlbums
        End If
        ' All fields are copied from the form. rpdChan.Value must be a Guid string, otherwise New
        ' Guid throws before anything is saved.
        hdAlbum.Name = txtAlbName.Value
        hdAlbum.ImageUrl = txtImgUrl.Value
        hdAlbum.Tag = txtTag.Value
        hdAlbum.UserName = UserName
        hdAlbum.Detail = txtDetail.Value
        hdAlbum.ChannelID = New Guid(rpdChan.Value)
        ' The HD path calls CreateInstance and then UpdateInstance(True) on the same Data, and
        ' redirects with isHd=true only if both succeed. The standard path passes the album
        ' straight to CreateInstance. On any False result no message is shown and the page stays.
        If addHdAlm Then
            Dim hds As HDMediaAlbumsService = Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService
            hds.Data = hdAlbum
            If hds.CreateInstance Then
                If hds.UpdateInstance(True) Then
                    Web.MsgBox.ShowAndRedirect(Page, Me.GetType, "添加成功！", "MyAlbum.aspx?isHd=true")
                End If
            End If
        Else
            Dim tmp As MediaAlbumsService = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService
            If tmp.CreateInstance(hdAlbum) = True Then
                Web.MsgBox.ShowAndRedirect(Page, Me.GetType, "添加成功！", "MyAlbum.aspx")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dropdown text comes from Name and its value from ID. AddAlbums turns that value into
    ''' ChannelID, and this list always holds standard channels.
    ''' </summary>
    Protected Sub ChanDateBind()

        Dim chanService As MediaChannelsService = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService
        Dim chan As Zenvanex.BLL.MediaChannels.MediaChannels = Zenvanex.BLL.MediaChannels.Provider.NewMediaChannels
        chanService.Data = chan
        rpdChan.DataSource = chanService.SelectAllInstance()
        rpdChan.DataTextField = "Name"
        rpdChan.DataValueField = "ID"
        rpdChan.DataBind()
    End Sub


    Protected Sub imgbtUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtUpdate.Click
        AddAlbums()
    End Sub

    Protected Sub Uploader_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Uploader.Init
        ' Both the cancel and select scripts run the script returned by
        ' RemoveFullScreenEventReference for "page-uploader".
        Uploader.CancelScript = RemoveFullScreenEventReference("page-uploader")
        ' Deleting an item posts back to UploaderPanel. The {0} placeholder stays in the argument.
        Uploader.DeleteItemScript = ClientScript.GetPostBackClientHyperlink(UploaderPanel, "{0}")
        ' Selecting an item writes the value placed at {0} into txtImgUrl on the client, and
        ' AddAlbums later saves that as ImageUrl.
        Uploader.SelectItemScript = "Zenvanex.$('" & Me.txtImgUrl.ClientID & "').value='{0}';" & RemoveFullScreenEventReference("page-uploader") & ";"
    End Sub

    ''' <summary>
    ''' The dropdown is rebound from the HD or the standard channel service so that the ChannelID
    ''' saved by AddAlbums matches the album kind. Rebinding replaces the earlier items and any
    ''' selection the user made.
    ''' </summary>
    Private Sub chkIsHD_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIsHD.CheckedChanged
        If chkIsHD.Checked Then
            Dim chanService As HDMediaChannelsService = Zenvanex.BLL.HDMediaChannels.Provider.HDMediaChannelsService
            Dim chan As Zenvanex.BLL.HDMediaChannels.HDMediaChannels = Zenvanex.BLL.HDMediaChannels.Provider.NewHDMediaChannels
            chanService.Data = chan
            rpdChan.DataSource = chanService.SelectAllInstance()
            rpdChan.DataTextField = "Name"
            rpdChan.DataValueField = "ID"
            rpdChan.DataBind()

        Else
            Dim chanService As MediaChannelsService = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService
            Dim chan As Zenvanex.BLL.MediaChannels.MediaChannels = Zenvanex.BLL.MediaChannels.Provider.NewMediaChannels
            chanService.Data = chan
            rpdChan.DataSource = chanService.SelectAllInstance()
            rpdChan.DataTextField = "Name"
            rpdChan.DataValueField = "ID"
            rpdChan.DataBind()
        End If
    End Sub

End Class
