Imports Zenvanex.BLL
Imports Zenvanex.BLL.Media

Partial Class AudioImage
    Inherits Zenvanex.Web.UserPage
    Public MediaID As String
    Public MediaType As String
    Public IsHD As Boolean
    Public Media As IMedia
    Public FileServer As Server.Server
    Public Max As Integer
    Public convertIndex As String
    ''' <summary>
    ''' On the first request, id, type and ishd come from the query string and are copied into
    ''' hidden text boxes. On postbacks they are read back from those boxes, and convertIndex is
    ''' read from txtIndex as well. Media is fetched again on every request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            MediaID = Request.QueryString("id")
            MediaType = Request.QueryString("type")
            IsHD = Request.QueryString("ishd")
            txtID.Text = MediaID
            txtType.Text = MediaType
            txtIsHD.Text = IsHD.ToString
        Else
            MediaID = txtID.Text
            MediaType = txtType.Text
            IsHD = CType(txtIsHD.Text, Boolean)
            convertIndex = txtIndex.Text
        End If
        Media = Zenvanex.BLL.Media.Provider.Medias.GetMediaById(MediaID)
    End Sub
    ''' <summary>
    ''' Sets the uploader's client-side scripts. Cancelling removes the "page-uploader" full-screen
    ''' handler. Deleting posts back through UploaderPanel with the item value substituted for {0}.
    ''' Selecting writes the {0} value into the ImageUrl box and then removes the same handler.
    ''' </summary>
    Protected Sub Uploader_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Uploader.Init
        Uploader.CancelScript = RemoveFullScreenEventReference("page-uploader")
        Uploader.DeleteItemScript = ClientScript.GetPostBackClientHyperlink(UploaderPanel, "{0}")
        Uploader.SelectItemScript = "Zenvanex.$('" & ImageUrl.ClientID & "').value='{0}';" & RemoveFullScreenEventReference("page-uploader") & ";"
    End Sub
    ''' <summary>
    ''' An empty ImageUrl only triggers a notice and does not stop the save, so the media is stored
    ''' with an empty image URL. The result is written as an inline script that alerts and, on
    ''' success, reloads the parent window.
    ''' </summary>
    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgbt_update.Click
        Dim imgUrl As String = ImageUrl.Text
        If ZenvaNex.String.IsNullOrEmpty(imgUrl) Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "您未选择图片,系统将会为您使用默认图片作为封面!")
        End If
        Media.ImageUrl = imgUrl
        ' The provider receives the record through its Data property, so Data must be assigned
        ' before UpdateInstance is called.
        Zenvanex.BLL.Media.Provider.Medias.Data = Media
        If Zenvanex.BLL.Media.Provider.Medias.UpdateInstance(True) Then
            Response.Write("<script>alert('设置成功!'); window.parent.location.reload();</script>")
        Else
            Response.Write("<script>alert('设置失败!'); </script>")
        End If
    End Sub
End Class
