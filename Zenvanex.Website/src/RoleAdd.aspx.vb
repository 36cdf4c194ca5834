Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web

Imports Zenvanex.BLL.Role
Imports Zenvanex.Web
Partial Class RoleAdd
    Inherits Web.ManagePage

    ''' <summary>
    ''' Holds the reason AddRole gives when it returns False, so the click handler can append it to
    ''' the failure message.
    ''' </summary>
    Dim msg As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub


    ''' <summary>
    ''' Redirects to the role list when AddRole succeeds; on failure it shows msg, which is not set
    ''' when CreateInstance itself returns False.
    ''' </summary>
    Private Sub btnSumbit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSumbit.Click
        Dim isAdd As Boolean = False
        isAdd = AddRole()
        If (isAdd) Then
            MsgBox.ShowAndRedirect(Page, Me.GetType, "添加成功！", "RoleList.aspx")
        Else
            MsgBox.Show(Page, Me.GetType, "添加失败！" & msg)
        End If
    End Sub

    ''' <summary>
    ''' The role is created only when the name is both filled in and not already used, checked in
    ''' that order; CreateInstance's result becomes the return value.
    ''' </summary>
    Private Function AddRole() As Boolean
        Dim tName As String = txtRoleName.Text
        If (ZenvaNex.String.IsNullOrEmpty(tName)) Then
            msg = "角色名不能为空!"
            Return False
        End If

        If (Zenvanex.BLL.Role.Provider.Roles.ExistRoleByRoleName(tName)) Then
            msg = "角色名已经存在!"
            Return False
        Else
            Dim role As Zenvanex.BLL.Role.Role = Zenvanex.BLL.Role.Provider.NewRole
            role.RoleName = tName
            role.IsSystem = chkIsSys.Checked
            Zenvanex.BLL.Role.Provider.Roles.Data = role
            Return Zenvanex.BLL.Role.Provider.Roles.CreateInstance()
        End If
    End Function

End Class
