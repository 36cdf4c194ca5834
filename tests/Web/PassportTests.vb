Imports System.Web
Imports Zenvanex.Web
Imports Zenvanex.Web.Passport
Imports Provider = Zenvanex.Web.Passport.Provider

''' <summary>
''' Passport.Provider and AuthenticateModule against the SQL stand-in (App.config: MaxInvalidAttempts 3,
''' UserIsApproved true, the Passport keys).
''' </summary>
Public Class PassportTests

    ''' <summary>
    ''' The password used at registration and by every login expected to succeed.
    ''' </summary>
    Private Const Pwd As String = "secret#1"

    ''' <summary>Registers a new user (which signs it in) and returns its name.</summary>
    Private Shared Function RegisterNew() As String
        ' A new request is started before Register is called. The 13-character name is cut to 10
        ' characters for the nick.
        TestRequest.Start("Regsiter.ashx", "")
        Dim name As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Dim user As New Zenvanex.BLL.User.User
        user.UserName = name
        user.Nick = name.Substring(0, 10)
        user.Password = Pwd
        user.Email = name & "@example.com"
        user.PasswordQuestion = "question"
        user.PasswordAnswer = "answer"
        Assert.Equal("注册成功", Provider.Register(user, Pwd))
        Return name
    End Function

    ''' <summary>
    ''' Each login gets a new request, so the response cookies checked afterwards come from this
    ''' attempt alone.
    ''' </summary>
    Private Shared Function Login(ByVal name As String, ByVal password As String) As MembershipEventStatus
        TestRequest.Start("login.ashx", "")
        Return Provider.Login(name, password)
    End Function

    <Fact>
    Public Sub RegisterSignsInAndTheCookieDecryptsToTheUser()
        WebHost.Run(
            Sub()
                Dim name As String = RegisterNew()
                Dim cookie As HttpCookie = HttpContext.Current.Response.Cookies(Provider.CookieName)
                ' The cookie does not hold the plain user name. Decrypt has to recover it.
                Assert.NotEqual(name, cookie.Value)
                Dim user As Site.User = AuthenticateModule.Decrypt(cookie.Value)
                Assert.Equal(name, user.Name)
                Assert.True(user.IsAuthenticated)
                Assert.Equal(name, HttpContext.Current.User.Identity.Name)
                ' A value not made by SetAuthCookie gives an anonymous user.
                Assert.False(AuthenticateModule.Decrypt("bm90IGEgY29va2ll").IsAuthenticated)

                Assert.Equal(MembershipEventStatus.Success, Login(name, Pwd))
                Assert.Equal(MembershipEventStatus.InvalidPassword, Login(name, "wrong#pass"))
                ' After the refused login, that request's response carries no passport cookie.
                Assert.DoesNotContain(Provider.CookieName, HttpContext.Current.Response.Cookies.AllKeys)
                Assert.Equal(MembershipEventStatus.InvalidUserName, Login("nobody" & name, Pwd))
            End Sub)
    End Sub

    <Fact>
    Public Sub WrongPasswordsLockTheUserAtMaxInvalidAttempts()
        WebHost.Run(
            Sub()
                Dim name As String = RegisterNew()
                Assert.Equal(MembershipEventStatus.InvalidPassword, Login(name, "wrong#1"))
                Assert.Equal(MembershipEventStatus.InvalidPassword, Login(name, "wrong#2"))
                Assert.Equal(MembershipEventStatus.InvalidPassword, Login(name, "wrong#3"))
                ' Three wrong passwords reach the limit of 3, so even the right password then
                ' answers IsLockedOut.
                Assert.Equal(MembershipEventStatus.IsLockedOut, Login(name, Pwd))
            End Sub)
    End Sub

    <Fact>
    Public Sub ChangePasswordNeedsTheOldOne()
        WebHost.Run(
            Sub()
                Dim name As String = RegisterNew()
                Assert.Equal("旧密码输入有误!", Provider.ChangePwd("wrong#pass", "newpass#2", "", name))
                Assert.Equal("更新成功!", Provider.ChangePwd(Pwd, "newpass#2", "", name))
                ' After the change, the old password is refused and the new one signs in.
                Assert.Equal(MembershipEventStatus.InvalidPassword, Login(name, Pwd))
                Assert.Equal(MembershipEventStatus.Success, Login(name, "newpass#2"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ModifyUserInfoKeepsThePassword()
        WebHost.Run(
            Sub()
                Dim name As String = RegisterNew()
                Dim user As Zenvanex.BLL.User.User = Zenvanex.BLL.User.Provider.Users.GetUserByName(name)
                ' Only the nick changes. The login that follows with Pwd shows that saving the
                ' user left the password as it was.
                user.Nick = "n" & name.Substring(1, 9)
                Assert.Equal("更新成功", Provider.ModifyUserInfo(user))
                Assert.Equal(MembershipEventStatus.Success, Login(name, Pwd))
            End Sub)
    End Sub

End Class
