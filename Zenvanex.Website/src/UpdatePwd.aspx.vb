Imports Zenvanex.BLL.User

Public Class UpdatePwd
    Inherits Web.UserPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The same admin-debug name substitution as the update handler, so the email shown
            ' belongs to the account being changed.
            Dim name As String = User.Identity.Name
            If Web.Page.__AdminDebug Then
                name = Web.Page.__AdminName
            End If
            Dim u As BLL.User.User = Provider.Users.GetUserByName(name)
            uemail.Value = u.Email
        End If
    End Sub

    Protected Sub imgbt_update_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbt_update.Click
        Dim e_mail As String = uemail.Value
        Dim new_pwd As String = upwd.Value
        Dim old_pwd As String = uopwd.Value
        Dim name As String = User.Identity.Name
        If Web.Page.__AdminDebug Then
            name = Web.Page.__AdminName
        End If
        ' ChangePwd returns a string, and that string is shown to the user as the message whether
        ' or not the change succeeded.
        Web.MsgBox.Show(Page, Me.GetType(), Web.Passport.Provider.ChangePwd(old_pwd, new_pwd, e_mail, name))
    End Sub
End Class
