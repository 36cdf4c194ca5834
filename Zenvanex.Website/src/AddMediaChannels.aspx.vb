' Code-behind for a management page that creates a media channel from form input. On the first
' load, DataBind fills the ad and parent-channel lists. The submit handler calls Add, which
' validates the text fields and stores the new record through the shared service. Add passes its
' failure reason back to the handler through the msg field. The uploader's scripts copy the chosen
' image path into the image URL box on the client.
Imports Ajax
Imports System.Web.UI.WebControls

Public Class AddMediaChannels
    Inherits Web.ManagePage  

    Private MediaChanService As BLL.MediaChannels.MediaChannelsService = BLL.MediaChannels.Provider.MediaChannelsService
    Private msg As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' Binding only on the first load keeps the user's selections on postback and stops the
            ' fixed parent entry and channel rows from being appended again.
            DataBind()
        End If
    End Sub

    Public Overrides Sub DataBind()
        Me.ddrAds.DataSource = BLL.MediaAds.Provider.MediaAdsService.SelectAllInstance
        Me.ddrAds.DataTextField = "Name"
        Me.ddrAds.DataValueField = "ID"
        Me.ddrAds.DataBind()

        ' This fixed entry is added before the channel rows and preselected, so a new channel
        ' defaults to it as parent.
        Me.ddrParent.Items.Add(New ListItem("顶级分类", "00000000-0000-0000-0000-000000000000"))
        Dim dt As DataTable = BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance
        For Each dr As DataRow In dt.Rows
            Me.ddrParent.Items.Add(New ListItem(dr.Item("Name").ToString, dr.Item("ID").ToString))
        Next
        Me.ddrParent.SelectedValue = "00000000-0000-0000-0000-000000000000"

    End Sub

    Protected Sub btnSumbit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSumbit.Click
        If Add() Then
            Web.MsgBox.ShowAndRedirect(Page, Me.GetType(), "添加成功!", "MediaChannelsList.aspx")
        Else
            ' msg holds the reason set by whichever check in Add failed.
            Web.MsgBox.Show(Page, Me.GetType(), "添加失败!" & msg)
        End If
    End Sub

    Protected Function Add() As Boolean
        Dim _Name As String = txtName.Text
        If ZenvaNex.String.IsNullOrEmpty(_Name) Then
            msg = "频道名不能为空!"
            Return False
        End If
        Dim _ImgURL As String = Me.txtImgUrl.Text
        If ZenvaNex.String.IsNullOrEmpty(_ImgURL) Then
            msg = "频道图片路径不能为空!"
            Return False
        End If
        Dim _Number As Integer = 0
        ' The rounded range check stops the later implicit Integer conversion from overflowing;
        ' for example, "12.7" passes and is stored as 13.
        If IsNumeric(txtNumber.Text) AndAlso Math.Round(CDbl(txtNumber.Text)) >= Integer.MinValue AndAlso Math.Round(CDbl(txtNumber.Text)) <= Integer.MaxValue Then
            _Number = txtNumber.Text
        Else
            msg = "排序序号只能为数字!"
            Return False
        End If

        ' The duplicate-name check runs only after every field has passed validation.
        If MediaChanService.ExistByName(_Name, "") Then
            msg = "频道名已经存在!"
            Return False
        End If
        Dim info As BLL.MediaChannels.MediaChannels = BLL.MediaChannels.Provider.NewMediaChannels
        info.ID = Guid.NewGuid
        info.Name = _Name
        info.ImageUrl = _ImgURL
        info.Tag = Me.txtTag.Text
        info.Detail = Me.txtDetail.Text
        info.Number = _Number
        info.FileCount = 0
        info.NewCount = 0
        ' If the ad list is empty, SelectedValue is empty and the Guid constructor throws.
        info.AdID = New Guid(Me.ddrAds.SelectedValue)
        info.IsHide = False
        info.IsBest = Me.IsBest.SelectedValue
        info.ShowHome = Me.ShowHome.SelectedValue
        info.ParentID = New Guid(Me.ddrParent.SelectedValue)
        info.LastUpdate = DateTime.Now
        ' Data must be assigned before CreateInstance, which saves whatever record the service
        ' currently holds.
        MediaChanService.Data = info
        Return MediaChanService.CreateInstance
    End Function
    Protected Sub Uploader_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Uploader.Init
        Uploader.CancelScript = RemoveFullScreenEventReference("page-uploader")
        Uploader.DeleteItemScript = ClientScript.GetPostBackClientHyperlink(UploaderPanel, "{0}")
        ' The uploader fills in {0}, so selecting a file writes its value into the image URL box
        ' and then runs the full-screen removal script.
        Uploader.SelectItemScript = "Zenvanex.$('" + txtImgUrl.ClientID + "').value='{0}';" + RemoveFullScreenEventReference("page-uploader") + ";"

    End Sub
End Class
