Imports Zenvanex.Web
Imports Zenvanex.DAL
Imports Zenvanex.BLL.MediaAlbums
Imports Zenvanex.BLL.HDMediaAlbums
Imports Zenvanex.BLL.HDMediaChannels
Imports Zenvanex.BLL.MediaChannels

Partial Public Class MyAlbumUpdate
    Inherits Zenvanex.Web.UserPage

    Protected WithEvents lblHD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkIsHD As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtAlbName As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents rpdChan As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents txtImgUrl As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtTag As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtDetail As Global.System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents imgbtUpdate As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents UploaderPanel As Global.System.Web.UI.UpdatePanel
    Protected WithEvents Uploader As Global.Zenvanex.Web.Controls.Uploader

    ''' <summary>
    ''' Album key parsed from the "id" query string on every request, including postbacks, and used
    ''' by AlbumsDataBind to pick the record to show.
    ''' </summary>
    Private hdId As Guid
    ''' <summary>
    ''' Chooses the HD or the standard service family for all three data methods; it is reset from
    ''' the "ishd" query string on each request, so a postback uses the same family as the first
    ''' display as long as the URL keeps the parameter, and it stays False when the parameter is
    ''' absent or empty.
    ''' </summary>
    Public isHd As Boolean = False

    ''' <summary>
    ''' Resolved in Page_Load and written onto the album as its owner name in UpdateAlbums.
    ''' </summary>
    Private userName As String

    ''' <summary>
    ''' Page_Load has no Handles clause, so it is attached to the Load event here; without this line
    ''' nothing on the page would be bound.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' In admin debug mode the configured admin name stands in for the signed-in user, so the
        ' update is stamped with that name instead.
        If __AdminDebug Then
            userName = __AdminName
        Else
            userName = User.Identity.Name
        End If
        ' CBool accepts text such as "true" or "false"; a value it cannot convert throws
        ' InvalidCastException and the page fails.
        If (Web.Common.Q("ishd").Length) > 0 Then
            isHd = CBool(Web.Common.Q("ishd"))
        End If
        ' A missing or malformed id makes the Guid constructor throw, so every request, postbacks
        ' included, needs a valid id in the URL.
        hdId = New Guid(Web.Common.Q("id"))
        ' Binding runs only on the first request, so on a postback the user's edits are not
        ' overwritten before UpdateAlbums reads them; channels are bound before the album so the
        ' album's channel exists as an option when it is selected.
        If Not IsPostBack Then
            ChanDateBind()
            AlbumsDataBind()
        End If
    End Sub

    ''' <summary>
    ''' Fills the channel drop-down with every channel of the chosen family, showing Name and
    ''' storing ID, which UpdateAlbums later parses back into a Guid.
    ''' </summary>
    Protected Sub ChanDateBind()
        If isHd = True Then
            Dim chandata As Zenvanex.BLL.HDMediaChannels.HDMediaChannels = Zenvanex.BLL.HDMediaChannels.Provider.NewHDMediaChannels()
            Dim chaService As Zenvanex.BLL.HDMediaChannels.HDMediaChannelsService = Zenvanex.BLL.HDMediaChannels.Provider.HDMediaChannelsService
            ' These services act on whatever object is assigned to Data, so it is set before the
            ' select call.
            chaService.Data = chandata
            rpdChan.DataSource = chaService.SelectAllInstance()
            rpdChan.DataTextField = "Name"
            rpdChan.DataValueField = "ID"
            rpdChan.DataBind()
        Else
            Dim chaService As Zenvanex.BLL.MediaChannels.MediaChannelsService = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService
            Dim chandata As Zenvanex.BLL.MediaChannels.MediaChannels = Zenvanex.BLL.MediaChannels.Provider.NewMediaChannels()
            chaService.Data = chandata
            rpdChan.DataSource = chaService.SelectAllInstance()
            rpdChan.DataTextField = "Name"
            rpdChan.DataValueField = "ID"
            rpdChan.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' The ID is set on a fresh object, that object becomes the service's Data, and its fields are
    ''' read after SelectSingleInstance succeeds, so the select fills this same object; if no record
    ''' matches, the form is left empty.
    ''' </summary>
    Protected Sub AlbumsDataBind()
        If isHd = True Then
            Dim ser As Zenvanex.BLL.HDMediaAlbums.HDMediaAlbumsService = Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService
            Dim data As Zenvanex.BLL.HDMediaAlbums.HDMediaAlbums = Zenvanex.BLL.HDMediaAlbums.Provider.NewHDMediaAlbums()
            data.ID = hdId
            ser.Data = data
            If ser.SelectSingleInstance Then
                ' The checkbox only reflects which family was loaded; saving follows isHd, not
                ' this box.
                chkIsHD.Checked = True
                txtAlbName.Value = data.Name
                txtDetail.Value = data.Detail
                txtImgUrl.Value = data.ImageUrl
                txtTag.Value = data.Tag
                ' The Guid's string form matches an option value bound in ChanDateBind, which
                ' selects the album's channel.
                rpdChan.Value = data.ChannelID.ToString
            End If
        Else
            Dim ser As Zenvanex.BLL.MediaAlbums.MediaAlbumsService = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService
            Dim data As Zenvanex.BLL.MediaAlbums.MediaAlbums = Zenvanex.BLL.MediaAlbums.Provider.NewMediaAlbums()
            data.ID = hdId
            ser.Data = data
            If ser.SelectSingleInstance Then
                chkIsHD.Checked = False
                txtAlbName.Value = data.Name
                txtDetail.Value = data.Detail
                txtImgUrl.Value = data.ImageUrl
                txtTag.Value = data.Tag
                rpdChan.Value = data.ChannelID.ToString
            End If
        End If
    End Sub
    '更新相册信息
    Protected Sub UpdateAlbums()
        ' The record is loaded again before saving so fields that are not on the form keep their
        ' stored values, then the editable ones are overwritten and the record is updated; cData
        ' is typed as IMediaAlbums so both branches set the same properties.
        If isHd = True Then
            Dim cData As Zenvanex.BLL.MediaAlbums.IMediaAlbums = Zenvanex.BLL.HDMediaAlbums.Provider.NewHDMediaAlbums()
            Dim cService As Zenvanex.BLL.HDMediaAlbums.HDMediaAlbumsService = Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService
            ' Reads the same "id" value that Page_Load parsed into hdId, straight from the
            ' request.
            cData.ID = New Guid(Page.Request.QueryString("id"))
            cService.Data = cData
            ' When the record is missing or the update returns False, no message is shown and the
            ' page simply renders again.
            If cService.SelectSingleInstance() Then
                cData.Name = txtAlbName.Value
                cData.ImageUrl = txtImgUrl.Value
                cData.Tag = txtTag.Value
                cData.UserName = userName
                cData.Detail = txtDetail.Value
                ' The selected option must hold a Guid string; an empty selection makes the Guid
                ' constructor throw.
                cData.ChannelID = New Guid(rpdChan.Value)
                If cService.UpdateInstance(True) Then
                    ' Shows the success message and returns to the album list with isHd=true, so
                    ' the list opens on HD albums.
                    Zenvanex.Web.MsgBox.ShowAndRedirect(Me.Page, Me.GetType, "更新成功！", "MyAlbum.aspx?isHd=true")
                End If
            End If
        Else
            Dim cData As Zenvanex.BLL.MediaAlbums.IMediaAlbums = Zenvanex.BLL.MediaAlbums.Provider.NewMediaAlbums()
            Dim cService As Zenvanex.BLL.MediaAlbums.MediaAlbumsService = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService
            cData.ID = New Guid(Page.Request.QueryString("id"))
            cService.Data = cData
            If cService.SelectSingleInstance() Then
                cData.Name = txtAlbName.Value
                cData.ImageUrl = txtImgUrl.Value
                cData.Tag = txtTag.Value
                cData.UserName = userName
                cData.Detail = txtDetail.Value
                cData.ChannelID = New Guid(rpdChan.Value)
                If cService.UpdateInstance(True) Then
                    ' Same message, but the list opens without the HD flag.
                    Zenvanex.Web.MsgBox.ShowAndRedirect(Me.Page, Me.GetType, "更新成功！", "MyAlbum.aspx")
                End If
            End If
        End If
    End Sub

    Protected Sub imgbtUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtUpdate.Click
        Call UpdateAlbums()
    End Sub
    Protected Sub Uploader_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Uploader.Init
        ' The uploader fills {0} with the item value: selecting an item writes it into the image
        ' URL box and runs the script for "page-uploader" again, and deleting posts UploaderPanel
        ' back with the item as the event argument.
        Uploader.CancelScript = RemoveFullScreenEventReference("page-uploader")
        Uploader.DeleteItemScript = Page.ClientScript.GetPostBackClientHyperlink(UploaderPanel, "{0}")
        Uploader.SelectItemScript = "Zenvanex.$('" & txtImgUrl.ClientID & "').value='{0}';" & RemoveFullScreenEventReference("page-uploader") & ";"
    End Sub
End Class
