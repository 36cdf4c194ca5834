' Edits one media album. On the first request it takes the album ID from the query string, fills
' the channel list, loads the album into the form, and keeps the ID in txtID, because page fields
' are rebuilt on every request. Submitting runs UpdateAlbums. It checks the name, the image URL
' and the user name, then that the name is unique in the chosen channel, then that the user
' exists. Only then does it build a new entity from the form and update it. Any failure reason
' travels to the message box through msg. The uploader is wired so that picking an item writes it
' into txtImgUrl.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Zenvanex.BLL.MediaAlbums
Imports Zenvanex.BLLFactory
Imports Zenvanex.DALFactory
Imports Ajax
Partial Public Class UpdateMediaAlbums
    Inherits Web.ManagePage
    Dim hdAlbumsService As MediaAlbumsService = Provider.MediaAlbumsService
    Dim albumID As String
    Dim hdAlbum As MediaAlbums
    Dim userName As String
    Dim msg As String

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then
            ' New Guid in AlbumsDataBind throws if this is missing or not in GUID format.
            albumID = Request.QueryString("id")

            ' The channel list is filled first, so AlbumsDataBind can select the album's channel
            ' among its items.
            ChanDateBind()
            AlbumsDataBind()

            txtID.Text = albumID

        Else
            ' The ID comes back from the form because page fields do not survive between requests.
            albumID = txtID.Text
        End If

        ' UpdateAlbums overwrites this with the text of txtUserName before it validates.
        If __AdminDebug Then
            userName = __AdminName
        Else
            userName = User.Identity.Name
        End If

    End Sub

    Protected Sub btnSumbit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSumbit.Click
        If Me.UpdateAlbums Then
            Web.MsgBox.ShowAndRedirect(Page, Me.GetType, "更新成功！", "MediaAlbumsList.aspx")
        Else
            ' msg holds a validation reason; it stays empty when only UpdateInstance returned
            ' False.
            Web.MsgBox.Show(Page, Me.GetType, "更新失败！" + msg)
        End If

    End Sub
    Protected Function AlbumsDataBind() As Boolean

        hdAlbum = Provider.NewMediaAlbums
        hdAlbum.ID = New Guid(albumID)
        hdAlbumsService.Data = hdAlbum

        ' Controls are filled only when the lookup finds the album; otherwise the form stays
        ' blank.
        If hdAlbumsService.SelectSingleInstance Then
            txtAlbName.Text = hdAlbum.Name
            txtDetail.Text = hdAlbum.Detail
            txtImgUrl.Text = hdAlbum.ImageUrl
            txtTag.Text = hdAlbum.Tag
            txtUserName.Text = hdAlbum.UserName
            rpdChan.SelectedValue = hdAlbum.ChannelID.ToString()
            ' The flags are shown as 1 or 0, so these lists need items whose values are "1" and
            ' "0".
            IsApproved.SelectedValue = getTrueAndFalse(hdAlbum.IsApproved)
            IsBest.SelectedValue = getTrueAndFalse(hdAlbum.IsBest)
        End If


    End Function

    Protected Function UpdateAlbums() As Boolean

        Dim albName As String = txtAlbName.Text
        userName = txtUserName.Text

        ' The checks run in order, and the first failure sets msg and stops, so nothing is written
        ' until all of them pass.
        If ZenvaNex.String.IsNullOrEmpty(albName) Then
            msg = "专辑名不能为空!"
            Return False
        End If
        Dim imageurl As String = txtImgUrl.Text
        If ZenvaNex.String.IsNullOrEmpty(imageurl) Then
            msg = "专辑图片路径不能为空!"
            Return False
        End If
        If ZenvaNex.String.IsNullOrEmpty(userName) Then
            msg = "用户名不能为空!"
            Return False
        End If

        Dim chanID As String = rpdChan.SelectedValue
        ' Uniqueness is checked against the selected channel, with this album's ID passed as well.
        If Provider.MediaAlbumsService.ExistByName(albName, chanID, albumID) Then
            msg = "专辑名(" + albName + ")在频道(" + rpdChan.SelectedItem.Text + ")中已经存在!"
            Return False
        End If

        ' This counts Users rows whose UserName matches exactly; a count of zero rejects the
        ' update.
        If getCountUser(userName) < 1 Then
            msg = "该用户不存在"
            Return False
        End If

        ' Every field is taken from the form, and LastUpdate is set to the server's current time.
        hdAlbum = Provider.NewMediaAlbums
        hdAlbum.ID = New Guid(albumID)
        hdAlbum.ChannelID = New Guid(chanID)
        hdAlbum.Name = albName
        hdAlbum.ImageUrl = imageurl
        hdAlbum.Detail = txtDetail.Text
        hdAlbum.Tag = txtTag.Text
        ' VB converts the selected text to Boolean: "1" becomes True and "0" becomes False.
        hdAlbum.IsApproved = IsApproved.SelectedValue
        hdAlbum.IsBest = IsBest.SelectedValue
        hdAlbum.LastUpdate = DateTime.Now
        hdAlbum.UserName = userName
        hdAlbum.ChannelID = New System.Guid(rpdChan.SelectedValue)
        hdAlbumsService.Data = hdAlbum

        Return hdAlbumsService.UpdateInstance(True)

    End Function
    Protected Sub ChanDateBind()


        rpdChan.DataSource = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance
        rpdChan.DataTextField = "Name"
        rpdChan.DataValueField = "ID"
        rpdChan.DataBind()

    End Sub
    Private Function getTrueAndFalse(ByVal where As Boolean) As Integer
        getTrueAndFalse = IIf(where, 1, 0)
    End Function
    Protected Sub Uploader_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Uploader.Init
        ' In each script, {0} is replaced by the item. Delete posts back UploaderPanel with the
        ' item as its argument. Select writes the item into the image URL box.
        Uploader.CancelScript = RemoveFullScreenEventReference("page-uploader")
        Uploader.DeleteItemScript = ClientScript.GetPostBackClientHyperlink(UploaderPanel, "{0}")
        Uploader.SelectItemScript = "Zenvanex.$('" + txtImgUrl.ClientID + "').value='{0}';" + RemoveFullScreenEventReference("page-uploader") + ";"
    End Sub

    Public Function getCountUser(ByVal userName As String) As Integer
        Dim alist As ArrayList = New ArrayList()
        ' A single equality condition on UserName, joined with And.
        alist.Add(New Zenvanex.DAL.SqlWhereParam("UserName", userName, Zenvanex.DAL.SqlWhereType.Equal, Zenvanex.DAL.LogicType.And))
        Return Zenvanex.BLL.User.Provider.Users.GetCount(alist)
    End Function
End Class
