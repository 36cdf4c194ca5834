Imports System.Web.UI.WebControls
Imports Ajax
Imports Zenvanex.Web
Imports Zenvanex.BLL.User
Imports Provider = Zenvanex.BLL.User.Provider
Imports Zenvanex.Web.Common
''' <summary>
''' Admin list of users, paged and filtered from the query string, whose rows call Ajax methods on
''' this class to delete, lock or approve users.
''' </summary>
Public Class UserList
    Inherits ManagePage

    Dim userIns As BLL.User.User
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This runs on every request, postbacks included, so the AjaxMethod functions below stay
        ' callable from client script.
        Utility.RegisterTypeForAjax(GetType(UserList))
        If Not Page.IsPostBack Then
            ' The grid is bound only on the first request; the search button leaves through a
            ' redirect.
            DataBind()

        End If
    End Sub
    Private Sub DataBind()
        ' The pager reads and writes its page index through the "page" query parameter, which is
        ' read again just below.
        Page2._urlPageIndexName = "page"
        Page2._pageSize = PageSize
        If q("page").Length > 0 Then
            CurrentPage = q("page")
        End If
        Dim whereList As New ArrayList
        ' The filters are exclusive: UserName wins, IsLock applies only without it, and neither
        ' gives an empty list, meaning all users. For example, ?UserName=ab&IsLock=1 returns only
        ' names containing "ab", locked or not.
        If q("UserName").Length > 0 Then
            Dim userName As String = q("UserName").ToString
            whereList.Add(New Zenvanex.DAL.SqlWhereParam("UserName", userName, DAL.SqlWhereType.Contains, Zenvanex.DAL.LogicType.And))
        ElseIf q("IsLock").Length > 0 Then
            ' The query value is converted to Integer implicitly, so a non-numeric IsLock throws
            ' here.
            Dim isLock As Integer = q("IsLock")
            whereList.Add(New Zenvanex.DAL.SqlWhereParam("IsLockedOut", isLock, DAL.SqlWhereType.Equals, Zenvanex.DAL.LogicType.And))
        Else
            whereList = New ArrayList
        End If
        ' Rows come newest CreationDate first, one page of PageSize rows; PageCount is handed to
        ' the pager after this call.
        DT_Data = BLL.User.Provider.Users.GetPageInstanceByWhereList(CurrentPage, PageSize, PageCount, whereList, "CreationDate DESC")
        Page2.PageCount = PageCount
        Repeater1.DataSource = DT_Data
        Repeater1.DataBind()
        If DT_Data.Rows.Count = 0 Then
        End If
    End Sub
    <AjaxMethod()>
    Public Function DelUser(ByVal userID As String) As Boolean
        ' A missing or empty id returns False without touching data; a string that is not a GUID
        ' makes New Guid throw.
        If userID Is Nothing Or userID = "" Then Return False
        Dim us As BLL.User.User
        us = Provider.NewUser
        us.ID = New Guid(userID)
        ' The delete acts on the provider's current Data, so a user carrying only the ID is set
        ' first.
        Provider.Users.Data = us
        Return (Provider.Users.DeleteInstance(True))

    End Function
    <AjaxMethod()>
    Public Function DelUsers(ByVal userIDs As String()) As Boolean
        If userIDs Is Nothing OrElse userIDs.Length = 0 Then Return False
        Dim us As BLL.User.User
        us = Provider.NewUser
        Provider.Users.Data = us
        ' The IDs are turned into a where list on the "ID" column, and any nonzero result counts
        ' as success.
        Return (Provider.Users.DeletesIntance(ConvertWhereListByStrings(userIDs, "ID"), True) <> 0)

    End Function
    <AjaxMethod()>
    Public Function LockUser(ByVal userID As String, ByVal lock As Boolean) As Boolean
        If userID Is Nothing Or userID = "" Then Return False

        ' True locks and False unlocks, matching the arguments written into the row links below.
        Return Provider.Users.LockUser(userID, lock)

    End Function
    <AjaxMethod()>
    Public Function AuthentUser(ByVal userID As String, ByVal authent As Boolean) As Boolean
        If userID Is Nothing Or userID = "" Then Return False

        ' True approves and False withdraws approval, as written into the row links below.
        Return Provider.Users.AuthentUser(userID, authent)

    End Function
    Private Sub Repeater1_ItemCreated(sender As Object, e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles Repeater1.ItemCreated

    End Sub

    Protected Sub imgSumbit_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles imgSumbit.Click
        Dim userName As String = txtUserName.Text
        ' Searching redirects with the name in the query string, so the GET path filters it; no
        ' page parameter is sent, so the list restarts at the first page.
        Response.Redirect("UserList.aspx?UserName=" & Server.UrlEncode(userName))
    End Sub

    Protected Sub Repeater1_ItemDataBound(sender As Object, e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles Repeater1.ItemDataBound
        ' Only data rows are handled; header, footer and separator items are skipped.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            If e.Item.ItemIndex >= 0 Then
                ' ItemIndex is used as a row index into DT_Data, which holds because the repeater
                ' was just bound to that same table.
                Dim isLock As Boolean = DT_Data.Rows(e.Item.ItemIndex)("IsLockedOut")
                Dim IsApproved As Boolean = DT_Data.Rows(e.Item.ItemIndex)("IsApproved")
                Dim hlLock As HyperLink = e.Item.FindControl("hlLock")
                Dim hlAuthent As HyperLink = e.Item.FindControl("hlAuthent")

                ' The link reverses the current state: a locked row shows "解锁" and calls
                ' lockUser(id,false), an unlocked row shows "锁定" and calls lockUser(id,true).
                If isLock = True Then
                    hlLock.Text = "解锁"
                    hlLock.Attributes.Add("OnClick", "lockUser('" & DT_Data.Rows(e.Item.ItemIndex)("ID").ToString & "',false);")

                Else
                    hlLock.Text = "锁定"
                    hlLock.Attributes.Add("OnClick", "lockUser('" & DT_Data.Rows(e.Item.ItemIndex)("ID").ToString & "',true);")
                End If
                ' Approval follows the same rule: approved rows call authentUser(id,false), the
                ' others authentUser(id,true).
                If IsApproved = True Then
                    hlAuthent.Text = "反审"
                    hlAuthent.Attributes.Add("OnClick", "authentUser('" & DT_Data.Rows(e.Item.ItemIndex)("ID").ToString & "',false);")

                Else
                    hlAuthent.Text = "审核"
                    hlAuthent.Attributes.Add("OnClick", "authentUser('" & DT_Data.Rows(e.Item.ItemIndex)("ID").ToString & "',true);")
                End If
            End If
        End If

    End Sub
End Class
