Imports Ajax
Imports System.Collections.Generic
Imports System.Web.UI.WebControls
Imports Zenvanex.BLL.Role
Imports Zenvanex.BLL


Partial Public Class RoleList
    Inherits Web.ManagePage

    ''' <summary>
    ''' Scratch value reused for each row as the repeater items are created.
    ''' </summary>
    Private isSys As Boolean

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Utility.RegisterTypeForAjax(GetType(RoleList))
        If Not Page.IsPostBack Then
            DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the pager and reads the page number and the optional IsSys filter from the query
    ''' string. It then fetches one page of roles into DT_Data and binds the repeater to it.
    ''' </summary>
    Private Sub DataBind()
        '将页面需要的分页参数赋值给分页控件
        Page2._urlPageIndexName = "page"
        Page2._pageSize = PageSize
        ' A query value such as page=3 replaces CurrentPage; without it the current value stays.
        If Web.Common.q("page").Length > 0 Then
            Me.CurrentPage = Web.Common.q("page")
        End If
        Dim intIsSys As Integer
        Dim list As New ArrayList
        ' With IsSys=1, one AND condition on the IsSystem column is added; without IsSys the list
        ' stays empty and no IsSystem condition is passed.
        If Web.Common.q("IsSys").Length > 0 Then
            intIsSys = Web.Common.q("IsSys")
            list.Add(New DAL.SqlWhereParam("IsSystem", intIsSys, , DAL.LogicType.And))
        End If
        '调用分页过程, 并获取查询的结果
        DT_Data = Zenvanex.BLL.Role.Provider.Roles.GetPageInstanceByWhereList(CurrentPage, PageSize, PageCount, list, "")
        ' PageCount is read after the paging call and handed to the pager control.
        Page2.PageCount = PageCount
        Repeater1.DataSource = DT_Data
        Repeater1.DataBind()
    End Sub


    ''' <summary>
    ''' 删除角色
    ''' </summary>
    <AjaxMethod()> _
    Function DelRole(ByVal RoleID As String) As Boolean
        ' The role is loaded by ID before DeleteInstance runs; a RoleID that is not a valid GUID
        ' makes New Guid throw.
        If RoleID Is Nothing Or RoleID = "" Then Return False
        Dim iRole As Zenvanex.BLL.Role.Role = Zenvanex.BLL.Role.Provider.NewRole
        iRole.ID = New Guid(RoleID)
        Zenvanex.BLL.Role.Provider.Roles.Data = iRole
        Zenvanex.BLL.Role.Provider.Roles.SelectSingleInstance()
        Return Zenvanex.BLL.Role.Provider.Roles.DeleteInstance(True)
    End Function


    ''' <summary>
    ''' 删除多个角色
    ''' </summary>
    <AjaxMethod()> _
    Function DelRoles(ByVal RoleIDs As String()) As Boolean
        ' All IDs are turned into conditions on the ID column and deleted in one call, after a
        ' fresh role is set as Data.
        If RoleIDs Is Nothing OrElse RoleIDs.Length = 0 Then Return False
        Dim iRole As Zenvanex.BLL.Role.Role = Zenvanex.BLL.Role.Provider.NewRole
        Zenvanex.BLL.Role.Provider.Roles.Data = iRole
        Return Zenvanex.BLL.Role.Provider.Roles.DeletesIntance(ConvertWhereListByStrings(RoleIDs, "ID"), True)
    End Function


    Private Sub Repeater1_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles Repeater1.ItemCreated
        ' Header, footer and separator items are skipped. A data item's ItemIndex matches its row
        ' in DT_Data, which the repeater is bound to.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            If e.Item.ItemIndex >= 0 Then
                isSys = DT_Data.Rows(e.Item.ItemIndex)("IsSystem")
                Dim LblIsSys As Label = CType(e.Item.FindControl("LblIsSys"), Label)
                If (isSys) Then
                    LblIsSys.Text = "是"
                Else
                    LblIsSys.Text = "否"
                End If
            End If
        End If
    End Sub
End Class
