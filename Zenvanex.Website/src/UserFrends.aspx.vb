' Lists the signed-in user's friends one page at a time and offers an Ajax call that deletes one
' friend by name. On the first request, DataBind reads the "page" query value, filters UserFriends
' rows by the user's name and binds the result to Repeater1 and the page2 pager. Both DataBind and
' Delpa use __AdminName in place of the login name when __AdminDebug is set.
Imports Zenvanex.DAL
Imports Zenvanex.BLL
Imports Zenvanex.Web.Page

Partial Public Class UserFrends
    Inherits Zenvanex.Web.UserPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registering this class lets client script call Delpa without a full postback.
        Ajax.Utility.RegisterTypeForAjax(GetType(Zenvanex.Website.UserFrends))
        If (Not Page.IsPostBack) Then
            DataBind()
        End If
    End Sub
    Private Sub DataBind()
        page2._urlPageIndexName = "page"
        page2._pageSize = 3
        ' The page number is only taken from the query when present; otherwise CurrentPage keeps
        ' its existing value.
        If Zenvanex.Web.Common.q("page").Length > 0 Then
            CurrentPage = CInt(Zenvanex.Web.Common.q("page"))
        End If
        Dim name As String = Page.User.Identity.Name
        If __AdminDebug Then
            name = __AdminName
        End If
        Dim param1 As New SqlWhereParam("UserName", name, SqlWhereType.Equal, LogicType.[AndAlso])
        Dim c As System.Collections.ArrayList = New System.Collections.ArrayList
        c.Add(param1)
        ' Fetches page CurrentPage at 12 rows per page, sorted by FriendName descending; PageCount
        ' is then passed on to the pager.
        DT_Data = UserFriend.Provider.UserFriends.GetPageInstanceByWhereList(CurrentPage, 12, PageCount, c, "FriendName DESC")
        page2.PageCount = PageCount
        Repeater1.DataSource = DT_Data
        Repeater1.DataBind()
    End Sub
    ''' <summary>
    ''' 删除好友
    ''' </summary>
    <Ajax.AjaxMethod()> _
    Public Function Delpa(ByVal name As String) As Boolean
        Dim d As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim param As New SqlWhereParam("FriendName", name, SqlWhereType.Equal, LogicType.[AndAlso])
        d.Add(param)
        Dim userName As String = Page.User.Identity.Name
        If __AdminDebug Then
            userName = __AdminName
        End If
        ' The second condition limits the delete to rows owned by the current user, so one user
        ' cannot remove another user's friend of the same name.
        param = New SqlWhereParam("UserName", userName, SqlWhereType.Equal, LogicType.[And])
        d.Add(param)

        ' Returns True when at least one row was removed, and False when nothing matched.
        Return UserFriend.Provider.UserFriends.DeletesIntance(d, True) > 0
    End Function
End Class
