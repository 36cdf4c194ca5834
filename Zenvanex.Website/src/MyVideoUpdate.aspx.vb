Imports Zenvanex.BLL.Media

Public Class MyVideoUpdate
    Inherits Web.UserPage

    ''' <summary>
    ''' On the first request only, a missing id shows an error message. Otherwise the channel and
    ''' album lists are filled before DataBind runs, because DataBind selects list entries by value
    ''' and those entries must already exist.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            If Web.Common.q("id").Length = 0 Then
                Web.MsgBox.Show(Page, Page.GetType(), "参数错误")
            Else
                ChannelDataBind()
                AlbumDataBind()
                DataBind()
            End If
        End If
    End Sub
    Private Sub AlbumDataBind()
        '专辑模块
        Dim dt As Data.DataTable = BLL.MediaAlbums.Provider.MediaAlbumsService.SelectAllInstance()
        Dim lt As New System.Web.UI.WebControls.ListItem()
        lt.Text = "不选择专辑"
        lt.Value = "00000000-0000-0000-0000-000000000000"
        albumid.Items.Add(lt)
        For Each dr As Object In dt.Rows
            Dim newlt As New System.Web.UI.WebControls.ListItem()
            newlt.Text = dr("Name")
            newlt.Value = dr("ID").ToString()
            albumid.Items.Add(newlt)
        Next
    End Sub
    Private Sub ChannelDataBind()
        ' Channels are bound straight from the table, using Name as the text and ID as the value,
        ' with no placeholder entry.
        Dim dt As Data.DataTable = BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance()
        channalid.DataSource = dt
        channalid.DataTextField = "Name"
        channalid.DataValueField = "ID"
        channalid.DataBind()
    End Sub

    Private Sub DataBind()
        Dim mv As Media = Provider.NewMedia()
        ' CInt raises an exception if the id query value is not numeric.
        mv.ID = CInt(Web.Common.q("id"))
        Provider.Medias.Data = mv
        ' The form fields are read from mv after the select, so the lookup writes its result into
        ' the object assigned to Data.
        If Provider.Medias.SelectSingleInstance() Then
            videoName.Value = mv.Name
            videoTag.Value = mv.Tag
            videoDetail.Value = mv.Detail
            channalid.Value = mv.ChannelID.ToString()
            albumid.Value = mv.AlbumID.ToString()
            ifBest.Checked = mv.UserBest
            ifTop.Checked = mv.UserTop
            ifUpload.Checked = mv.Download
        Else
            Web.MsgBox.Show(Page, Page.GetType(), "没有查询到相关数据")
        End If
    End Sub

    Protected Sub imgbtUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbtUpdate.Click


        If Web.Common.q("id").Length = 0 Then
            Web.MsgBox.Show(Page, Page.GetType(), "参数错误")
        Else
            ' The owner name is the signed-in user, or the configured admin name when admin
            ' debugging is on.
            Dim name As String = User.Identity.Name
            If Web.Page.__AdminDebug Then
                name = Web.Page.__AdminName
            End If
            Dim mark As Boolean = False
            Dim mv As Media = Provider.NewMedia()
            mv.ID = CInt(Web.Common.q("id"))
            mv.ID = mv.ID
            Provider.Medias.Data = mv
            ' The update runs only if the record exists and its owner matches the name, ignoring
            ' case. Otherwise mark stays False and the same error message appears.
            If Provider.Medias.SelectSingleInstance() AndAlso String.Equals(mv.UserName, name, StringComparison.OrdinalIgnoreCase) Then
                ' Both Guid values are parsed from the currently selected list items. A non-GUID
                ' value makes New Guid throw.
                mv.ChannelID = New Guid(channalid.Items(channalid.SelectedIndex).Value)
                mv.Detail = videoDetail.Value
                mv.Download = ifUpload.Checked
                mv.Name = videoName.Value
                mv.UserTop = ifTop.Checked
                mv.Tag = videoTag.Value
                mv.UpdateTime = Now()
                mv.UserBest = ifBest.Checked
                mv.AlbumID = New Guid(albumid.Items(albumid.SelectedIndex).Value)
                mark = Provider.Medias.UpdateInstance(True)
            End If
            If mark Then
                Web.MsgBox.ShowAndRedirect(Page, Me.GetType(), "修改成功！", "MyUserVideos.aspx")
            Else
                Web.MsgBox.Show(Page, Me.GetType(), "数据处理错误！")
            End If
        End If
    End Sub
End Class
