Imports Zenvanex.BLL.MediaAds
Imports Provider = Zenvanex.BLL.MediaAds.Provider
Imports System.Data
Imports ZenvaNex
Imports Zenvanex.Web

''' <summary>
''' Admin page that checks the ad form, stores one new media ad through the ad service and then
''' returns to the ad list.
''' </summary>
Public Class AddAds
    Inherits Zenvanex.Web.ManagePage

    Dim media As MediaAdsService = Provider.MediaAdsService
    Dim msg As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The type options are added only on the first request: on postback the dropdown keeps its
        ' items from view state, so adding them again would duplicate every option.
        If IsPostBack = False Then
            DataBind()
        End If

    End Sub

    ''' <summary>
    ''' The item values "0", "1" and "2" become the ad's Type in add, through ddlType.SelectedValue.
    ''' </summary>
    Public Overrides Sub DataBind()
        MyBase.DataBind()
        '默认铺面广告,0
        '频道页面广告,1
        '文件送达广告2
        ddlType.Items.Add(New ListItem("默认广告", "0"))
        ddlType.Items.Add(New ListItem("频道广告", "1"))
        ddlType.Items.Add(New ListItem("文件广告", "2"))
    End Sub

    Protected Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        Dim suc As Boolean = False

        suc = add()

        ' On failure, msg holds the reason set by add, so the alert reads as the failure text
        ' followed by that reason.
        If suc = True Then

            MsgBox.ShowAndRedirect(Page, Me.GetType(), "添加成功！", "MediaAdsList.aspx")
        Else

            MsgBox.Show(Page, Me.GetType(), "添加失败！" & msg)
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first one that fails sets msg and returns False before the
    ''' service is called; for example, a name with an empty path stops at the path check.
    ''' </summary>
    Protected Function add() As Boolean
        Dim adsName As String = txtAdsName.Text
        If String.IsNullOrEmpty(adsName) Then
            msg = "广告名不能为空!"
            Return False
        End If
        Dim adsPath As String = txtAdsPath.Text
        If String.IsNullOrEmpty(adsPath) Then
            msg = "广告路径不能为空!"
            Return False
        End If
        Dim showTime As Integer = 5
        ' TryParse accepts only whole-number text, so "5.5" or an empty box fails here.
        If Not Integer.TryParse(txtShowTime.Text, showTime) Then
            msg = "播放时长只能为数字!"
            Return False
        End If

        '判断名字是否已经存在
        If Provider.MediaAdsService.ExistByName(adsName, "") Then
            msg = "广告名已经存在!"
            Return False
        End If

        '得到类型
        Dim type As Integer = ddlType.SelectedValue
        Dim mediaAdsTable As New DataTable()
        Dim adsItem As MediaAds = Provider.NewMediaAds
        adsItem.ID = Guid.NewGuid
        adsItem.Name = adsName
        adsItem.Path = adsPath
        adsItem.ShowTime = showTime
        adsItem.Type = type
        ' Each date is set only when its text passes IsDate; otherwise that field keeps whatever
        ' NewMediaAds gave it.
        If IsDate(txtStartTime.Text) Then adsItem.StartDate = txtStartTime.Text
        If IsDate(txtEndTime.Text) Then adsItem.EndDate = txtEndTime.Text
        ' The service acts on the object held in Data, so Data must be set before CreateInstance,
        ' whose result becomes add's return value.
        media.Data = adsItem
        Return media.CreateInstance()
    End Function
End Class
