' Login form that passes the typed user name and password to Passport.Provider.Login.
Imports Zenvanex.Web

Public Class Login
    Inherits Web.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


    End Sub

    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSubmit.Click
        Dim username As String = txtUserName.Text
        Dim pwd As String = txtPwd.Text

        ' Only the Success status counts as a successful login.
        Dim evmsg As Passport.MembershipEventStatus = Passport.Provider.Login(username, pwd)

        If evmsg = Passport.MembershipEventStatus.Success Then
            ' A successful login goes to the management start page; any other status shows the
            ' provider's message for it.
            Response.Redirect("/Management/Default.aspx")
        Else
            MsgBox.Show(Page, Me.[GetType](), Passport.Provider.GetMembershipEventStatusMessage(evmsg))
        End If

    End Sub
End Class
