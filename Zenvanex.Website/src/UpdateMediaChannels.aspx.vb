Imports System.Data
Imports System.Web.UI.WebControls
Imports Zenvanex.BLL.MediaChannels
Imports Zenvanex.DAL
Imports Zenvanex.Web

Partial Public Class UpdateMediaChannels
    Inherits Web.ManagePage

    ''' <summary>
    ''' chanDateBind and Update both use this service, and each sets its Data to a channel model
    ''' before calling it.
    ''' </summary>
    Private hdMediaChanService As BLL.MediaChannels.MediaChannelsService = BLL.MediaChannels.Provider.MediaChannelsService
    ''' <summary>
    ''' hdId is not kept between requests on its own, so Page_Load copies it into txtID on first
    ''' load and reads it back on postback.
    ''' </summary>
    Private hdId, msg As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If (Not IsPostBack) Then
            hdId = Request.QueryString("ID")
            ' The lists are filled before chanDateBind, so the ads and parent items already exist
            ' when their SelectedValue is set from the stored channel.
            Me.DataBind()
            Call chanDateBind()
            txtID.Text = hdId
        Else
            hdId = txtID.Text
        End If
    End Sub

    ''' <summary>
    ''' Page_Load calls this only on the first load, so the parent list is filled once per page
    ''' visit.
    ''' </summary>
    Public Overrides Sub DataBind()

        ddrAds.DataSource = BLL.MediaAds.Provider.MediaAdsService.SelectAllInstance()
        ddrAds.DataTextField = "Name"
        ddrAds.DataValueField = "ID"
        ddrAds.DataBind()

        ' A fixed first entry for a top-level choice comes before every channel; Update parses its
        ' value as ParentID like any other item.
        ddrParent.Items.Add(New ListItem("顶级分类", "00000000-0000-0000-0000-000000000000"))

        Dim dt As DataTable = BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance()

        For Each dr As DataRow In dt.Rows
            ddrParent.Items.Add(New ListItem(dr("Name").ToString, dr("ID").ToString))
        Next
    End Sub


    ''' <summary>
    ''' 绑定对象
    ''' </summary>
    Protected Sub chanDateBind()
        '实例化一个频道类
        Dim chanmodel As BLL.MediaChannels.MediaChannels = BLL.MediaChannels.Provider.NewMediaChannels()
        ' hdId comes from the ID query value; if that value is missing or is not a GUID, New Guid
        ' throws.
        chanmodel.ID = New System.Guid(hdId)
        '赋值给频道实例
        hdMediaChanService.Data = chanmodel
        '绑定数据
        If hdMediaChanService.SelectSingleInstance() Then

            txtName.Text = chanmodel.Name
            txtImgUrl.Text = chanmodel.ImageUrl
            txtTag.Text = chanmodel.Tag
            txtDetail.Text = chanmodel.Detail
            txtNumber.Text = chanmodel.Number.ToString
            ' Booleans are shown as radio values 1 or 0; Update converts SelectedValue back, so
            ' "1" becomes True.
            ShowHome.SelectedValue = IIf(chanmodel.ShowHome = True, 1, 0)
            IsBest.SelectedValue = IIf(chanmodel.IsBest = True, 1, 0)
            ddrAds.SelectedValue = chanmodel.AdID.ToString
            ddrParent.SelectedValue = chanmodel.ParentID.ToString

        End If

    End Sub

    ''' <summary>
    ''' 更新频道
    ''' </summary>
    Protected Function Update() As Boolean
        ' Checks run in order: name, image path, number, then duplicate name. The first failure
        ' sets msg and returns False.
        Dim cName As String = txtName.Text
        If (ZenvaNex.String.IsNullOrEmpty(cName)) Then
            Me.msg = "频道名不能为空!"

            Return False
        End If

        Dim cImgUrl As String = txtImgUrl.Text
        If (ZenvaNex.String.IsNullOrEmpty(cImgUrl)) Then
            Me.msg = "频道图片路径不能为空!"

            Return False
        End If

        Dim iNumbers As Integer = 0
        ' The text is range-checked as a rounded double before CInt. For example, 3000000000 fails
        ' and gives the number message, while 12.6 becomes 13.
        If IsNumeric(txtNumber.Text) AndAlso Math.Round(CDbl(txtNumber.Text)) >= Integer.MinValue AndAlso Math.Round(CDbl(txtNumber.Text)) <= Integer.MaxValue Then
            iNumbers = CInt(txtNumber.Text)
        Else
            Me.msg = "排序序号只能为数字!"

            Return False
        End If


        Dim cId As String = Request.QueryString("ID")
        ' The name check is given hdId, while the model ID below is parsed from the query string
        ' again.
        If (hdMediaChanService.ExistByName(cName, hdId)) Then
            Me.msg = "频道名已经存在!"

            Return False
        Else
            Dim model As BLL.MediaChannels.MediaChannels = BLL.MediaChannels.Provider.NewMediaChannels()
            model.ID = New System.Guid(cId)
            model.Name = cName
            model.ImageUrl = cImgUrl
            model.Tag = txtTag.Text
            model.Detail = txtDetail.Text
            model.Number = iNumbers
            ' Saving always sets IsHide to False, whatever the channel held before.
            model.IsHide = False
            model.IsBest = IsBest.SelectedValue
            model.ShowHome = ShowHome.SelectedValue
            model.ParentID = New Guid(ddrParent.SelectedValue)
            model.AdID = New System.Guid(ddrAds.SelectedValue)
            hdMediaChanService.Data = model
            Return hdMediaChanService.UpdateInstance(True)
        End If
    End Function

    Protected Sub btnSumbit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSumbit.Click
        If (Update()) Then
            MsgBox.ShowAndRedirect(Page, Me.GetType, "更新成功!", "MediaChannelsList.aspx")
        Else
            ' msg carries the reason from Update; it is empty when UpdateInstance itself returns
            ' False.
            MsgBox.Show(Page, Me.GetType, "添加失败!" & Me.msg)
        End If
    End Sub

    Protected Sub Uploader_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Uploader.Init
        ' Configures the uploader's client scripts. Cancel and select both remove the
        ' page-uploader full-screen reference, delete posts back to UploaderPanel with {0} as the
        ' argument, and select writes {0} into txtImgUrl.
        Me.Uploader.CancelScript = Me.RemoveFullScreenEventReference("page-uploader")

        Me.Uploader.DeleteItemScript = ClientScript.GetPostBackClientHyperlink(UploaderPanel, "{0}")
        Me.Uploader.SelectItemScript = "Zenvanex.$('" & Me.txtImgUrl.ClientID & "').value='{0}';" & Me.RemoveFullScreenEventReference("page-uploader") & ";"
    End Sub
End Class
