Imports Zenvanex.Web
Imports Zenvanex.BLL.User
Imports Provider = Zenvanex.BLL.User.Provider
Imports Zenvanex.Web.Common
''' <summary>
''' Admin page that builds a new user from the form fields, registers it through the Passport
''' provider and then signs the administrator back in.
''' </summary>
Public Class UserAdd
    Inherits ManagePage
    ''' <summary>
    ''' Holds the text returned by Register; only the exact success string counts as success.
    ''' </summary>
    Dim msg As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Protected Sub btnSumbit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSumbit.Click
        AddUser()
    End Sub

    Private Function AddUser() As Boolean

        Dim us As BLL.User.User
        us = Provider.NewUser
        us.UserName = Me.txtUserName.Text
        us.Nick = Me.txtNick.Text
        us.Password = Me.txtPwd.Text
        us.Email = Me.txtEmail.Text
        ' City and Province come from the raw posted values under each control's UniqueID, so
        ' whatever the browser posted under that name is used, not the control's server-side
        ' state.
        us.City = Request.Params(ctl00_ContentPlaceHolder1_City.UniqueID)
        us.Province = Request.Params(ctl00_ContentPlaceHolder1_Province.UniqueID)
        us.TEL = Me.txtTEL.Text
        us.Gender = Me.radGender.SelectedValue
        us.RealName = Me.txtRealName.Text
        us.IM = Me.txtIM.Text
        us.PasswordQuestion = Me.txtQus.Text
        us.PasswordAnswer = txtAns.Text
        ' IsDate rejects an empty or malformed birthday, so registration stops here with a message
        ' and False, before Register runs.
        If IsDate(calBirthday.Text) Then
            us.Birthday = calBirthday.Text
        Else
            MsgBox.Show(Page, Me.GetType, "日期格式错误!")
            Return False
        End If
        Provider.Users.Data = us
        ' The administrator's name is read before Register so it can be restored afterwards.
        Dim adminName As String = User.Identity.Name
        ' The confirmation password from txtPwd2 is passed separately for Register to compare.
        msg = Passport.Provider.Register(us, Me.txtPwd2.Text)
        If msg = "注册成功" Then
            ' Register signs the new user in; the administrator stays signed in.
            AuthenticateModule.SetAuthCookie(adminName)
            MsgBox.ShowAndRedirect(Page, Me.GetType, msg, "UserList.aspx")
        Else
            MsgBox.Show(Page, Me.GetType, msg)
        End If
        ' True is returned whether or not Register succeeded; only a bad date gives False.
        Return True
    End Function

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Page.ClientScript.RegisterClientScriptInclude("UserInfo", "/JS/User/UserInfo.js")
        Me.Page.ClientScript.RegisterClientScriptInclude("WdatePicker", "/My97DatePicker/My97DatePicker/WdatePicker.js")
    End Sub
End Class
