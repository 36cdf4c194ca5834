Imports Zenvanex.BLL.MediaAds
Imports Provider = Zenvanex.BLL.MediaAds.Provider
Imports ZenvaNex
Imports Zenvanex.Web


Public Class MediaAdsList
    Inherits Zenvanex.Web.ManagePage

    Dim media As MediaAdsService = Provider.MediaAdsService

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If IsPostBack = False Then
            AdsBind()
        End If

    End Sub

    ''' <summary>
    ''' Builds one page of ads, newest ID first, for the repeater and hands PageCount to the Page2
    ''' pager after the query.
    ''' </summary>
    Protected Sub AdsBind()
        Dim model As MediaAds = Provider.NewMediaAds

        Page2._urlPageIndexName = "page"
        Page2._pageSize = PageSize

        ' A non-empty "page" query value is converted to CurrentPage implicitly, so "?page=3"
        ' shows page 3, and a missing value falls back to page 1.
        If q("page").Length > 0 Then
            CurrentPage = q("page")
        Else
            CurrentPage = 1
        End If
        media.Data = model
        Repeater1.DataSource = media.GetPageInstance(CurrentPage, PageSize, PageCount, "ID DESC")
        Page2.PageCount = PageCount
        Repeater1.DataBind()
    End Sub


    ''' <summary>
    ''' Formats a date as four-digit year, two-digit month and two-digit day, with no time part.
    ''' </summary>
    Public Shared Function GetDate(ByVal da As DateTime) As String
        Return da.ToString("yyyy-MM-dd")
    End Function

    Protected Sub Repeater1_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles Repeater1.ItemCommand

        If e.CommandName = "myDel" Then
            ' CommandArgument must be a GUID string, or this constructor throws.
            Dim id As Guid = New Guid(e.CommandArgument.ToString)
            Dim adsItem As MediaAds = Provider.NewMediaAds
            adsItem.ID = id
            media.Data = adsItem
            ' The list is rebound only when the delete succeeds; a failed delete shows nothing.
            If media.DeleteInstance(True) Then
                Zenvanex.Web.MsgBox.Show(Page, Me.GetType(), "删除成功！")
                AdsBind()
            End If
        End If
    End Sub


End Class
