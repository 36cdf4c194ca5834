Imports System.Guid
Imports Zenvanex.BLL
Imports System.IO
Partial Class ImageList
    Inherits Zenvanex.Web.UserPage

    Public MediaID As String
    Public MediaType As String
    Public IsHD As Boolean
    Public Media As Media.IMedia
    Public FileServer As Server.Server
    Public Max As Integer
    Public convertIndex As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            MediaID = Request.QueryString("id")
            MediaType = Request.QueryString("type")
            IsHD = Request.QueryString("ishd") 'True/1 高清 False/0 不高清
            txtID.Text = MediaID
            txtType.Text = MediaType
            txtIsHD.Text = IsHD.ToString
        Else
            MediaID = txtID.Text
            MediaType = txtType.Text
            IsHD = CType(txtIsHD.Text, Boolean)
            convertIndex = txtIndex.Text
        End If
        ' The HD flag chooses which provider loads the record, and the same split is used when
        ' saving in the Set command.
        If IsHD Then
            Media = HDMedia.Provider.HDMedias.GetMediaById(MediaID)
        Else
            Media = Zenvanex.BLL.Media.Provider.Medias.GetMediaById(MediaID)
        End If
        FileServer = Zenvanex.BLL.Server.Provider.Servers.GetFileServer(Media.ServerID.ToString)
        ' FileSize is read as a time of day and turned into the media length in seconds; for
        ' example, 0:02:05 gives Max = 125.
        Max = New TimeSpan(Media.FileSize.Hour, Media.FileSize.Minute, Media.FileSize.Second).TotalSeconds
        ' MediaType is a string compared with 0 through implicit conversion, so the image list is
        ' visible only for type "0".
        If MediaType = 0 Then
            Repeater1.Visible = True
        Else
            Repeater1.Visible = False
        End If
        ' The list is bound only on the first request; on postbacks the repeater keeps its items
        ' from view state.
        If Not Page.IsPostBack Then
            Dim fileName As String = Media.FileName
            Dim imgs() As String = Zenvanex.BLL.Media.Provider.Medias.GetImagesByMedia(Media)
            Repeater1.DataSource = imgs
            Repeater1.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' The Set and Del commands both take the image name from the command argument and also
    ''' overwrite MediaID with it.
    ''' </summary>
    Private Sub Repeater1_ItemCommand(ByVal source As Object, ByVal e As RepeaterCommandEventArgs) Handles Repeater1.ItemCommand
        Select Case e.CommandName
            Case "Set"
                MediaID = e.CommandArgument
                Dim imgName As String = e.CommandArgument
                ' Only names with an underscore after the first character are handled. For
                ' "abc_3.jpg", arr(1) is "3.jpg", the suffix is "3" and ImageUrl becomes "_3". If
                ' the second part has no dot after its first character, the suffix stays Nothing
                ' and ImageUrl is cleared.
                If imgName.IndexOf("_") > 0 Then
                    Dim arr() As String = imgName.Split("_"c)
                    Dim imgSuffix As String
                    If arr(1).IndexOf(".") > 0 Then
                        imgSuffix = arr(1).Split("."c)(0)
                    End If
                    If Not ZenvaNex.String.IsNullOrEmpty(imgSuffix) Then
                        Media.ImageUrl = "_" & imgSuffix
                    Else
                        Media.ImageUrl = ""
                    End If

                    If IsHD Then
                        HDMedia.Provider.HDMedias.Data = Media
                        If HDMedia.Provider.HDMedias.UpdateInstance(True) Then
                            Response.Write("<script>alert('设置成功!'); window.parent.location.reload();</script>")
                        Else
                            Response.Write("<script>alert('设置失败!'); </script>")
                        End If
                    Else
                        Zenvanex.BLL.Media.Provider.Medias.Data = Media
                        If Zenvanex.BLL.Media.Provider.Medias.UpdateInstance(True) Then
                            Response.Write("<script>alert('设置成功!'); window.parent.location.reload();</script>")
                        Else
                            Response.Write("<script>alert('设置失败!'); </script>")
                        End If
                    End If
                End If
            Case "Del"
                MediaID = e.CommandArgument
                Dim imgFile As String = e.CommandArgument
                ' The bare image name is expanded by GetImgUrl into the path that is passed to the
                ' file server's Delete.axd. The current URL is sent as returnurl so the browser
                ' comes back to this page after deletion.
                imgFile = Zenvanex.BLL.Media.Provider.Medias.GetImgUrl("", imgFile, "", "")
                Dim url As String
                url = FileServer.Domain & "Delete.axd?file=" & imgFile & "&returnurl=" & Server.UrlEncode(Context.Request.Url.ToString)
                Response.Redirect(url)
        End Select


    End Sub

    ''' <summary>
    ''' The timer polls whether the conversion for Media.ID2 is finished. When it is, polling stops
    ''' and the page redirects to its own URL. That produces a fresh non-postback load, which
    ''' rebinds the image list.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim v As Boolean
        v = Convert.Provider.MediaConverts.HasConvertedByID(Media.ID2.ToString)
        If v Then
            Timer1.Enabled = False
            Response.Redirect(Request.Url.ToString)
            Response.End()
        End If
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim m As Integer
        Dim t As String = txtTime.Text
        ' IsNumeric also accepts decimals, and CType then rounds them; for example, 7.6 becomes 8.
        If Not IsNumeric(t) Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "请输入有效的截图时间(秒)!")
            Exit Sub
        End If
        m = CType(t, Integer)
        ' A screenshot request is queued with ConvertIndex -1 and ImageTime set to the entered
        ' seconds, copying file details from the loaded media.
        Dim newConvert As Convert.MediaConvert = Convert.Provider.NewMediaConvert
        With newConvert
            .ID = Media.ID2
            .ConvertIndex = -1
            .ImageTime = m
            .IsConverted = 0
            .MediaType = 0
            .FileName = Media.FileName
            .ServerID = Media.ServerID
            .Type = 1
            .UploadDate = Media.UploadDate
            .IsHD = IsHD
            .CurrentExt = Media.FileExt
        End With
        If Convert.Provider.MediaConverts.CreateInstance(newConvert) Then
            ' Whatever ConvertIndex holds after CreateInstance is kept in txtIndex so later
            ' postbacks load it into convertIndex. Enabling the timer then starts the polling in
            ' Timer1_Tick.
            txtIndex.Text = newConvert.ConvertIndex.ToString
            'alert
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "请求截图成功！请稍候")
            Timer1.Enabled = True
        Else
            'alert
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "提供程序错误")
        End If

    End Sub
End Class
