Imports System.Data
Imports Zenvanex.BLL.Media
Imports Provider = Zenvanex.BLL.Media.Provider
Imports Zenvanex.Web

''' <summary>
''' Edit page for one media record chosen by the "id" query value: it fills both dropdowns, loads
''' the record into the form, and on submit reloads the record and saves the edited fields.
''' </summary>
Public Class MediaUpdate
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsPostBack = False Then
            If Q("id").Length = 0 Then
                MsgBox.Show(Page, Page.GetType, "参数错误")
            Else

                ' Both dropdowns are filled before the record is loaded, so the SelectedValue
                ' assignments in DataBind find matching items.
                ChannelDataBind()
                AlbumDataBind()
                Me.DataBind()
            End If

        End If

    End Sub

    Private Sub DataBind()

        Dim model As Zenvanex.BLL.Media.Media = Zenvanex.BLL.Media.Provider.NewMedia
        ' The query text is assigned to the GUID ID by implicit conversion.
        model.ID = Q("id")
        Provider.Medias.Data = model
        ' The form fields are read back from the same model object that was placed in Data after
        ' the select succeeds.
        If Provider.Medias.SelectSingleInstance Then

            txtMediaName.Text = model.Name
            rpdAml.SelectedValue = model.AlbumID.ToString
            rpdChan.SelectedValue = model.ChannelID.ToString
            ' The radio lists use "1" and "0", so getTrueAndFalse turns True into 1 and False into
            ' 0.
            IsApproved.SelectedValue = getTrueAndFalse(model.IsApproved)
            IsBest.SelectedValue = getTrueAndFalse(model.IsBest)
            IsLoad.SelectedValue = getTrueAndFalse(model.Download)
            txtDetail.Text = model.Detail
            txtTag.Text = model.Tag
        Else
            MsgBox.Show(Page, Page.GetType, "没有查询到相关数据")
        End If

    End Sub

    Private Function getTrueAndFalse(ByVal where As Boolean) As Integer
        ' IIf returns Object, which is converted to the Integer result.
        Return IIf(where, 1, 0)
    End Function

    Private Sub ChannelDataBind()

        Dim dt As DataTable = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance


        Dim ls1 As New ListItem
        ls1.Text = "不选择频道"
        ls1.Value = "00000000-0000-0000-0000-000000000000"

        ' The placeholder item goes first, followed by one item per channel row, with Name as text
        ' and ID as value.
        rpdChan.Items.Add(ls1)
        For Each dr In dt.Rows

            Dim ls As New ListItem
            ls.Text = dr("Name")
            ls.Value = dr("ID").ToString
            rpdChan.Items.Add(ls)
        Next
    End Sub

    Private Sub AlbumDataBind()
        Dim dt As DataTable = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService.SelectAllInstance


        Dim ls1 As New ListItem
        ls1.Text = "不选择专辑"
        ls1.Value = "00000000-0000-0000-0000-000000000000"

        ' Same pattern as the channel list: a placeholder first, then one item per album row.
        rpdAml.Items.Add(ls1)
        For Each dr In dt.Rows

            Dim ls As New ListItem
            ls.Text = dr("Name")

            ls.Value = dr("ID").ToString
            rpdAml.Items.Add(ls)
        Next
    End Sub

    Protected Sub btnSumbit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSumbit.Click
        If Q("id").Length = 0 Then
            MsgBox.Show(Page, Page.GetType, "参数错误")
        Else
            Dim isSuc As Boolean = False
            Dim model2 As Zenvanex.BLL.Media.Media = Zenvanex.BLL.Media.Provider.NewMedia
            model2.ID = Q("id")
            model2.ID = model2.ID
            Provider.Medias.Data = model2
            ' The record is loaded again before the edits are applied, so fields not on the form
            ' keep the values stored for them.
            If Provider.Medias.SelectSingleInstance Then
                ' Every dropdown value is GUID text, either the placeholder or a row ID, so New
                ' Guid can parse it.
                model2.ChannelID = New Guid(rpdChan.SelectedValue)
                model2.Detail = txtDetail.Text
                ' The "1"/"0" radio values convert implicitly to Boolean, so "1" gives True.
                model2.Download = IsLoad.SelectedValue
                model2.Name = txtMediaName.Text
                model2.Tag = txtTag.Text
                model2.UpdateTime = DateTime.Now
                model2.IsBest = IsBest.SelectedValue
                model2.IsApproved = IsApproved.SelectedValue
                model2.AlbumID = New Guid(rpdAml.SelectedValue)
                isSuc = Provider.Medias.UpdateInstance(True)
            End If
            ' isSuc stays False when the record is not found, so that case shows the same error as
            ' a failed update.
            If isSuc Then
                MsgBox.ShowAndRedirect(Page, Me.GetType(), "修改成功！", "MediaList.aspx")
            Else
                MsgBox.Show(Page, Me.GetType(), "数据处理错误！")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reset clears the text boxes and returns both dropdowns to their placeholder; the radio lists
    ''' stay unchanged and nothing is saved.
    ''' </summary>
    Protected Sub imgChong_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgChong.Click
        txtMediaName.Text = ""
        rpdAml.SelectedValue = "00000000-0000-0000-0000-000000000000"
        rpdChan.SelectedValue = "00000000-0000-0000-0000-000000000000"
        txtDetail.Text = ""
        txtTag.Text = ""
    End Sub

End Class
