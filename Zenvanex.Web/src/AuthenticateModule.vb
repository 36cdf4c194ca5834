Imports System.Web

''' <summary>
''' 身份验证模块：把登录 Cookie 中的 Site.User 放入 Context.User
''' </summary>
''' <remarks>
''' Cookie 名为 Passport.Provider.CookieName，有效期 CookieTimeout 分钟 (CookieSlidingExpiration 时滑动)，
''' 值为 "用户名|发出时间|到期时间|数据" 用 COOKIE_KEY/COOKIE_IV 加密。
''' </remarks>
Public NotInheritable Class AuthenticateModule
    Implements IHttpModule

    Public Sub Init(ByVal context As HttpApplication) Implements IHttpModule.Init
        ' Runs on every request's AuthenticateRequest, so Context.User already holds a Site.User
        ' before page code runs; Page.User and OnAuthenticate read it from there.
        AddHandler context.AuthenticateRequest, AddressOf OnAuthenticateRequest
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub

    Private Sub OnAuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        Dim context As HttpContext = DirectCast(sender, HttpApplication).Context
        ' Starts anonymous so a request without a valid cookie still gets a non-null Site.User.
        Dim user As New Site.User
        Dim cookie As HttpCookie = context.Request.Cookies(Passport.Provider.CookieName)
        If cookie IsNot Nothing Then
            ' Decrypt catches every failure and hands back a fresh user, so a malformed cookie
            ' only leaves the request anonymous.
            Dim cookieUser As Site.User = Decrypt(cookie.Value)
            If cookieUser.IsAuthenticated Then
                user = cookieUser
                '滑动过期：过了一半有效期后重新发出
                If Passport.Provider.CookieSlidingExpiration AndAlso Date.Now > user.IssueDate.AddTicks((user.Expiration - user.IssueDate).Ticks \ 2) Then
                    ' Example: issued at 10:00 with a 60-minute timeout, the expiry is 11:00 and
                    ' half the span is 30 minutes, so a request after 10:30 reissues the cookie.
                    ' Only the name carries over; the new ticket's Data is whatever a new
                    ' Site.User holds.
                    user = SetAuthCookie(user.Name, context)
                End If
            End If
        End If
        context.User = user
    End Sub

    ''' <summary>
    ''' 设置登录 Cookie
    ''' </summary>
    Public Shared Sub SetAuthCookie(ByVal userName As String)
        Dim context As HttpContext = HttpContext.Current
        context.User = SetAuthCookie(userName, context)
    End Sub

    ''' <summary>
    ''' Builds the ticket fields as name, issue ticks, expiry ticks and data; Decrypt reads them
    ''' back by position, so this order and the '|' separator must stay in step with it.
    ''' </summary>
    Private Shared Function SetAuthCookie(ByVal userName As String, ByVal context As HttpContext) As Site.User
        Dim user As New Site.User
        user.Name = userName
        user.Expiration = user.IssueDate.AddMinutes(Passport.Provider.CookieTimeout)
        Dim value As String = String.Join("|", New String() {user.Name, user.IssueDate.Ticks.ToString(), user.Expiration.Ticks.ToString(), user.Data})
        Dim cookie As New HttpCookie(Passport.Provider.CookieName, ZenvaNex.String.Encrypt(value, Passport.Provider.COOKIE_KEY, Passport.Provider.COOKIE_IV))
        cookie.Path = "/"
        ' The browser lifetime equals the ticket's own expiry.
        cookie.Expires = user.Expiration
        context.Response.Cookies.Set(cookie)
        '同一请求中读取 Request.Cookies 也能得到新的 Cookie
        context.Request.Cookies.Set(cookie)
        Return user
    End Function

    ''' <summary>
    ''' 退出登录：清除 Cookie
    ''' </summary>
    Public Shared Sub SignOut()
        Dim context As HttpContext = HttpContext.Current
        Dim cookie As New HttpCookie(Passport.Provider.CookieName, "")
        cookie.Path = "/"
        ' A past expiry makes the browser delete the cookie; dropping it from Request.Cookies and
        ' resetting Context.User make the rest of this request treat the user as signed out too.
        cookie.Expires = Date.Now.AddYears(-1)
        context.Response.Cookies.Set(cookie)
        context.Request.Cookies.Remove(Passport.Provider.CookieName)
        context.User = New Site.User
    End Sub

    ''' <summary>
    ''' 解密 Cookie 值，无效时返回未登录的用户
    ''' </summary>
    Public Shared Function Decrypt(ByVal cookieValue As String) As Site.User
        Dim user As New Site.User
        Try
            ' Fewer than four fields or non-numeric ticks throw here and end in the Catch.
            Dim parts As String() = ZenvaNex.String.Decrypt(cookieValue, Passport.Provider.COOKIE_KEY, Passport.Provider.COOKIE_IV).Split("|"c)
            user.IssueDate = New Date(CLng(parts(1)))
            user.Expiration = New Date(CLng(parts(2)))
            user.Data = parts(3)
            user.Name = parts(0)
        Catch ex As Exception
            user = New Site.User
        End Try
        Return user
    End Function

End Class
