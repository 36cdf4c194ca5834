' Edits an existing ad identified by the ID query-string value. On the first request, AdsDataBind
' adds the three fixed ad types and loads the ad's stored fields into the form. On click,
' UpdateAds checks the input and saves; msg carries any failure reason into the alert, and success
' redirects to the ad list. Both methods build a Guid from the ID, so an ID that is not a Guid
' throws.
Partial Public Class UpdateAds
    Inherits Zenvanex.Web.ManagePage

    Private mediaAdsManager As Zenvanex.BLL.MediaAds.MediaAdsService = Zenvanex.BLL.MediaAds.Provider.MediaAdsService
    Dim msg As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Call AdsDataBind()
        End If
    End Sub

    ''' <summary>
    ''' This runs only when the request is not a postback. Calling it on a postback would add the
    ''' three type items a second time.
    ''' </summary>
    Protected Sub AdsDataBind()
        ddlType.Items.Add(New ListItem("默认广告", "0"))
        ddlType.Items.Add(New ListItem("频道广告", "1"))
        ddlType.Items.Add(New ListItem("文件广告", "2"))

        Dim adsID As Guid = New Guid(Request.QueryString("ID"))

        Dim newMediaAds As Zenvanex.BLL.MediaAds.MediaAds = Zenvanex.BLL.MediaAds.Provider.NewMediaAds()
        newMediaAds.ID = adsID

        ' The lookup fills the passed object by its ID. If it returns False, the form fields are
        ' left empty.
        If mediaAdsManager.getMediaAdaByid(newMediaAds) Then
            txtAdsName.Text = newMediaAds.Name
            txtAdsPath.Text = newMediaAds.Path
            txtShowTime.Text = newMediaAds.ShowTime.ToString()
            txtStartTime.Text = newMediaAds.StartDate
            ' Stored types map to the item values "0", "1" and "2" added above.
            ddlType.SelectedValue = newMediaAds.Type
            txtEndTime.Text = newMediaAds.EndDate
        End If

    End Sub

    Protected Function UpdateAds() As Boolean
        Dim AdsName As String = txtAdsName.Text, AdsPath As String
        If ZenvaNex.String.IsNullOrEmpty(AdsName) Then
            msg = "广告名不能为空!"
            Return False
        End If

        AdsPath = txtAdsPath.Text
        If ZenvaNex.String.IsNullOrEmpty(AdsPath) Then
            msg = "广告路径不能为空!"
            Return False
        End If

        ' The starting value 5 is always replaced. TryParse sets the value to 0 on failure and the
        ' method returns, so "abc" is rejected and "12" saves 12.
        Dim showtime As Int32 = 5
        If Not Integer.TryParse(txtShowTime.Text, showtime) Then
            msg = "播放时长只能为数字!"
            Return False
        End If


        ' The name check also receives the edited ad's own ID from the query string.
        If Zenvanex.BLL.MediaAds.Provider.MediaAdsService.ExistByName(AdsName, Request.QueryString("ID")) Then
            msg = "广告名已经存在!"
            Return False
        End If
        Dim Type As Int32
        Type = ddlType.SelectedValue


        Dim media As Zenvanex.BLL.MediaAds.MediaAds = Zenvanex.BLL.MediaAds.Provider.NewMediaAds()
        media.ID = New Guid(Request.QueryString("ID"))
        media.Name = AdsName
        media.Path = AdsPath
        media.ShowTime = showtime
        media.Type = Type
        ' A date is copied only if the text parses as a date. Otherwise StartDate or EndDate stays
        ' as NewMediaAds created it before UpdateInstance runs.
        If IsDate(txtStartTime.Text) Then media.StartDate = txtStartTime.Text
        If IsDate(txtEndTime.Text) Then media.EndDate = txtEndTime.Text
        mediaAdsManager.Data = media
        Return mediaAdsManager.UpdateInstance(True)
    End Function

    Protected Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        Dim isSuccess As Boolean = False
        isSuccess = Me.UpdateAds()
        If isSuccess = True Then
            Call Zenvanex.Web.MsgBox.ShowAndRedirect(Page, Me.GetType(), "更新成功！", "MediaAdsList.aspx")
        Else
            Call Zenvanex.Web.MsgBox.Show(Page, Me.GetType(), "更新失败！" & msg)
        End If
    End Sub


End Class
