''' <summary>
''' Shows a member's media in pages of six, picking the filter and sort order from the "sele" query
''' value (0 to 6) and the page number from "page". Page_PreInit compares the "UserName" request
''' value with the signed-in name, or the debug admin name, and stores the result in the flag that
''' EnableAutenticated returns. DataBind later reads that flag and the login name to decide whether
''' to record a visit. Each link button only redirects back with a new "sele" and the visited name,
''' so every view change is a fresh GET that runs DataBind again.
''' </summary>
Public Class Member
    Inherits Zenvanex.Web.UserPage
    Dim userSer As Zenvanex.BLL.User.Users = Zenvanex.BLL.User.Provider.Users
    Dim selectStatic As Integer = 0
    Dim aml As Zenvanex.BLL.MediaAlbums.MediaAlbumsService = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService
    Dim userFriend As Zenvanex.BLL.UserFriend.UserFriends = Zenvanex.BLL.UserFriend.Provider.UserFriends
    Private _VisitedUserName As String
    Private _LoginUserName As String
    Private _enableAutenticated As Boolean = True

    ''' <summary>
    ''' Returns the flag set in Page_PreInit, which runs before Load; it stays True unless a
    ''' UserName is given that differs from the signed-in name.
    ''' </summary>
    Public Overrides ReadOnly Property EnableAutenticated() As Boolean
        Get
            Return _enableAutenticated
        End Get
    End Property

    Private Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        ' Request.Params looks up keys without regard to case, so the "userName" key written by
        ' the link buttons is found here.
        _VisitedUserName = Request.Params("UserName")
        If ZenvaNex.String.IsNullOrEmpty(_VisitedUserName) Then
            _enableAutenticated = True
        Else
            If Zenvanex.Web.Page.__AdminDebug Then
                _LoginUserName = Zenvanex.Web.Page.__AdminName
            Else
                _LoginUserName = Me.User.Identity.Name
            End If
            ' This is the only place the flag turns False, and _LoginUserName is only assigned on
            ' this branch; DataBind relies on both when it records visits.
            If _VisitedUserName <> _LoginUserName Then
                _enableAutenticated = False
            End If
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(Member))
        If Not Page.IsPostBack Then
            DataBind()
        End If
    End Sub
    Private Sub DataBind()
        page2._urlPageIndexName = "page"
        page2._pageSize = 6
        If Common.q("page").Length > 0 Then CurrentPage = Common.q("page")
        If Zenvanex.Web.Page.__AdminDebug Then
            _VisitedUserName = Zenvanex.Web.Page.__AdminName
        End If
        Dim where As SqlWhereParam
        Dim whereList As New ArrayList
        Dim order As String = "UploadDate DESC"
        If Common.q("sele").Length > 0 Then
            selectStatic = Common.q("sele")
        Else
            selectStatic = 0
        End If
        whereList = New ArrayList()
        ' Cases 0, 1, 5 and 6 add WHERE conditions, and 3 and 4 only change the sort. Case 2, and
        ' any value outside 0 to 6, applies no filter and keeps newest-first upload order.
        Select Case selectStatic
            Case 0
                Dim w As New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.And)
                whereList.Add(w)
            Case 1
                Dim dtFirend As DataTable = Zenvanex.BLL.UserFriend.Provider.UserFriends.GetFriendsByUserName(_VisitedUserName)
                Dim list As New ArrayList
                ' With no friends the method returns early, so the repeater is not rebound and no
                ' visit is recorded.
                If dtFirend.Rows.Count > 0 Then
                    For Each dr As Object In dtFirend.Rows
                        list.Add(dr("FriendName").ToString())
                    Next
                    Dim w0 As New SqlWhereParam("UserName", list, SqlWhereType.In, LogicType.And)
                    ' w0 carries LogicType.And while w1 and w2 carry Or;
                    ' GetPageInstanceByWhereList decides how the three combine.
                    Dim w1 As New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.Or)
                    Dim w2 As New SqlWhereParam("IsConverted", True, SqlWhereType.Equal, LogicType.Or)
                    whereList.Add(w0)
                    whereList.Add(w1)
                    whereList.Add(w2)
                Else
                    Return
                End If
            Case 2
            Case 3
                order = "TotalView DESC"
            Case 4
                order = "CommentCount DESC"
            Case 5
                Dim dtAlbum As DataTable = aml.SelectTop(1, "LastUpdate DESC")
                Dim albumId As String
                ' SelectTop(1, ...) yields at most one row, so the loop keeps that row's ID. With
                ' zero rows albumId stays Nothing and the next line returns before binding.
                For Each dr As Object In dtAlbum.Rows
                    albumId = dr("ID").ToString
                Next
                If albumId Is Nothing Then Return
                where = New SqlWhereParam("AlbumID", New Guid(albumId), SqlWhereType.Equal, LogicType.And)
                whereList.Add(where)
            Case 6
                Dim dtAlbum As DataTable = aml.SelectTop(1, "TotalView DESC")
                Dim albumId As String
                For Each dr As Object In dtAlbum.Rows
                    albumId = dr("ID").ToString
                Next
                If albumId Is Nothing Then Return
                where = New SqlWhereParam("AlbumID", New Guid(albumId), SqlWhereType.Equal, LogicType.And)
                whereList.Add(where)
        End Select

        DT_Data = Zenvanex.BLL.Media.Provider.Medias.GetPageInstanceByWhereList(CurrentPage, 6, PageCount, whereList, order)
        ' Views 3, 4 and 5 cap the pager at three pages; the other views use the PageCount passed
        ' through the query call.
        If selectStatic = 3 Or selectStatic = 4 Or selectStatic = 5 Then
            page2.PageCount = 3
        Else
            page2.PageCount = PageCount
        End If
        Repeater1.DataSource = DT_Data
        Repeater1.DataBind()

        '记录访问个人空间的访客
        If (_enableAutenticated = False And ZenvaNex.String.IsNullOrEmpty(_LoginUserName) = False) Then
            ' A visit is recorded only when PreInit found a different, non-empty signed-in user;
            ' the host name saved is _VisitedUserName after any debug override above.
            Dim visit As Zenvanex.BLL.Visit.Visit = CType(Zenvanex.BLL.Visit.Provider.NewVisit(), Zenvanex.BLL.Visit.Visit)
            visit.HostName = _VisitedUserName
            visit.VisitorName = _LoginUserName
            visit.VisitTime = DateTime.Now
            Zenvanex.BLL.Visit.Provider.Visits.Data = visit
            Zenvanex.BLL.Visit.Provider.Visits.CreateInstance()
        End If
    End Sub

    Protected Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Setting the field only builds the URL. Fields do not survive the redirect, so the next
        ' request reads sele back from the query.
        selectStatic = 0
        Response.Redirect("/My/Member.aspx?sele=" + selectStatic.ToString + "&userName=" + _VisitedUserName)
    End Sub

    Protected Sub LinkButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton2.Click
        selectStatic = 1
        Response.Redirect("/My/Member.aspx?sele=" + selectStatic.ToString + "&userName=" + _VisitedUserName)
    End Sub

    Protected Sub LinkButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton3.Click
        selectStatic = 2
        Response.Redirect("/My/Member.aspx?sele=" + selectStatic.ToString + "&userName=" + _VisitedUserName)
    End Sub

    Protected Sub LinkButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton4.Click
        selectStatic = 3
        Response.Redirect("/My/Member.aspx?sele=" + selectStatic.ToString + "&userName=" + _VisitedUserName)
    End Sub

    Protected Sub LinkButton5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton5.Click
        selectStatic = 4
        Response.Redirect("/My/Member.aspx?sele=" + selectStatic.ToString + "&userName=" + _VisitedUserName)
    End Sub

    Protected Sub LinkButton6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton6.Click
        selectStatic = 5
        Response.Redirect("/My/Member.aspx?sele=" + selectStatic.ToString + "&userName=" + _VisitedUserName)
    End Sub
    Protected Sub LinkButton7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton7.Click
        selectStatic = 6
        Response.Redirect("/My/Member.aspx?sele=" + selectStatic.ToString + "&userName=" + _VisitedUserName)
    End Sub

    ''' <summary>
    ''' For album views 5 and 6 it uses the passed id. Otherwise it ignores id and takes ID from the
    ''' current data item through Eval, so it only works while the repeater is binding.
    ''' </summary>
    Public Function getImgPath(ByVal id As String) As String
        If Common.q("sele").Length > 0 Then
            ' The query text is converted implicitly to Integer, so "sele" must be numeric here
            ' and in DataBind.
            selectStatic = Common.q("sele")
        Else
            selectStatic = 0
        End If

        If selectStatic = 5 Or selectStatic = 6 Then
            Return Zenvanex.Output.Items.Cache_New.GetAlbumPath(id, False, 0, 1)
        Else
            Return Zenvanex.Output.Items.Cache_New.GetImgPath(Eval("ID").ToString, False)
        End If

    End Function
End Class
