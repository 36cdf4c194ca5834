' Handles login, logout and password recovery, chosen by the case-insensitive type parameter, and
' answers with a one-element JSON array holding one object. Each branch sets _msg, and a
' successful login also writes user fields first; msg is appended last in every case. A missing
' type yields an error message without entering any branch.
Imports Zenvanex.Web.AjaxPage
Imports Zenvanex.Web.Site
Imports Zenvanex.Web.Passport
Imports System.Text
Imports Zenvanex.Web
Imports ZenvaNex

Public Class Login1
    Inherits AjaxPage

    Protected Overrides Function GetResponseString() As String
        'type:"forgetpassword",(0)
        'userName:1,(1)
        'email:2,(2)
        Dim _msg = ""
        Dim IsError = False
        ' retuTf is Append's last argument for msg; it starts True and turns False once login has
        ' written username, matching the True given to the first field and the False given to
        ' later ones.
        Dim retuTf = True
        If Me.Request Is Nothing Then
            _msg = "请求出错"
            IsError = True
        End If

        Dim strtype As String = If(Me.Request.Params("type"), "")
        If strtype = "" Then
            _msg = "请求类型缺失"
            IsError = True
        End If

        Dim jsonStr = New StringBuilder
        jsonStr.Append("[")
        jsonStr.Append("{")

        If Not IsError Then
            Select Case strtype.ToLower
                Case "login"
                    Dim userName = Me.Request.Params("userName").ToString
                    Dim password = Me.Request.Params("pwd").ToString()

                    ' 做验证
                    Dim status = Passport.Provider.Login(userName, password)
                    If status <> MembershipEventStatus.Success Then
                        _msg = Passport.Provider.GetMembershipEventStatusMessage(status)
                    Else
                        _msg = Passport.Provider.GetMembershipEventStatusMessage(status)

                        ' Reads the cookie named by Passport.Provider.CookieName and decrypts it
                        ' into the Site.User whose name, ID and manager flag are returned.
                        Dim cookieValue = Me.Request.Cookies(Passport.Provider.CookieName).Value
                        Dim loginUser As Site.User = CType(AuthenticateModule.Decrypt(cookieValue), Site.User)
                        '向前台页面写入用户名信息
                        Append(jsonStr, "username", loginUser.Name, True)
                        retuTf = False
                        Append(jsonStr, "userID", Zenvanex.BLL.User.Provider.Users.GetUserIDByUserName(loginUser.Name), False)
                        Append(jsonStr, "manager", loginUser.IsManager, False)
                        ' Replaces the status message set above with a fixed success text.
                        _msg = "登录成功"
                    End If
                Case "logout"
                    Dim isSuccess = Passport.Provider.Logout()

                    If isSuccess Then
                        _msg = "成功退出"
                    Else
                        _msg = "退出失败"
                    End If
                Case "forgetpassword"
                    Dim userName As String = Me.Request.Params("userName").ToString
                    Dim email As String = Me.Request.Params("email").ToString

                    ' _msg is handed to GetUserByEmail, but when no user is found it is
                    ' overwritten with a fixed message below.
                    Dim foundUser As Zenvanex.BLL.User.IUser = Zenvanex.BLL.User.Provider.Users.GetUserByEmail(userName, email, _msg)
                    If Not foundUser Is Nothing Then
                        Try
                            Common.FindPassword(foundUser)
                            ' Success is signalled by the literal text True in msg; on failure msg
                            ' holds the exception message followed by any inner exception message.
                            _msg = "True"
                        Catch ex As Exception
                            _msg = ex.Message
                            If Not ex.InnerException Is Nothing Then
                                _msg += ex.InnerException.Message
                            End If
                        End Try
                    Else
                        _msg = "没有找到相匹配的记录, 请求失败!"
                    End If
                Case Else
                    _msg = "非法请求类型"
            End Select
        End If
        Append(jsonStr, "msg", _msg, retuTf)

        jsonStr.Append("}")
        jsonStr.Append("]")

        Return jsonStr.ToString
    End Function

End Class
