' Lists media albums page by page in a repeater, optionally narrowed to one user name, and deletes
' albums chosen on the client through an Ajax method. The search button does not filter in place.
' It redirects with selceWhere and Name in the query string, and AlbumsDateBind reads them back on
' the next first load. The paging control takes its page index from the same "page" query key that
' AlbumsDateBind parses.
Imports System.Web
Imports System.Data
Imports Zenvanex.BLL.MediaAlbums
Imports Zenvanex.BLLFactory
Imports Zenvanex.DALFactory
Imports Ajax

Partial Public Class MediaAlbumsList
    Inherits Web.ManagePage
    Dim albumsService As MediaAlbumsService = Provider.MediaAlbumsService
    Dim selceWhere As Integer


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, so client script can always call the
        ' AjaxMethod Dels.
        Utility.RegisterTypeForAjax(GetType(MediaAlbumsList))
        If Not IsPostBack Then
            AlbumsDateBind()
        End If
    End Sub

    Protected Sub AlbumsDateBind()
        Dim album As MediaAlbums = Provider.NewMediaAlbums


        ' This must match the key parsed below, so the page links that Page2 renders feed back
        ' into CurrentPage.
        Page2._urlPageIndexName = "page"
        Page2._pageSize = PageSize


        albumsService.Data = album

        Dim dt As DataTable
        Dim strSelectWhere As String
        strSelectWhere = Me.selectWhere.Text

        If Web.Common.q("page").Length > 0 Then
            CurrentPage = Web.Common.q("page")
        Else
            CurrentPage = 1
        End If

        ' The name filter applies only when both selceWhere and Name are non-empty; the numeric
        ' value of selceWhere does not choose the query. For example, ?selceWhere=1&Name= falls
        ' through to the unfiltered listing and resets selceWhere to 0.
        If Web.Common.q("selceWhere").Length > 0 Then
            selceWhere = Web.Common.q("selceWhere")
            If Web.Common.q("Name").Length > 0 Then
                '按名字查询
                Dim wherestr As String = Web.Common.q("Name")
                dt = albumsService.getAlbumsByUserName(CurrentPage, PageSize, PageCount, wherestr, "ID DESC")
            Else
                selceWhere = 0
                dt = albumsService.GetPageInstance(CurrentPage, PageSize, PageCount, "ID DESC")
            End If
        Else
            selceWhere = 0
            dt = albumsService.GetPageInstance(CurrentPage, PageSize, PageCount, "ID DESC")
        End If

        Repeater1.DataSource = dt
        ' PageCount is read only after the service call, so the pager shows the count left by that
        ' query.
        Page2.PageCount = PageCount
        Repeater1.DataBind()

    End Sub

    <AjaxMethod()> _
      Public Function Dels(ByVal hdID As String()) As String
        ' A null or empty selection returns the text "False" without touching the service.
        If hdID Is Nothing OrElse hdID.Length = 0 Then
            Return Convert.ToString(False)
        End If
        Dim albums As MediaAlbums = Provider.NewMediaAlbums

        albumsService.Data = albums
        ' Each string in hdID becomes an ID condition, and the service result is returned to the
        ' client as a string.
        Return albumsService.DeletesIntance(ConvertWhereListByStrings(hdID, "ID"), True)
    End Function

    Protected Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        selceWhere = Convert.ToInt32(selectWhere.SelectedValue)
        ' The filter is carried in the query string, where AlbumsDateBind reads it on the next
        ' load.
        Response.Redirect("/Management/MediaAlbums/MediaAlbumsList.aspx?selceWhere=" + selceWhere.ToString() + "&Name=" + Server.UrlEncode(txtWhere.Text))
    End Sub

End Class
