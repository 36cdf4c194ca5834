Imports System
Imports System.Web
Imports System.Web.Services
Imports ZenvaNex
Imports Zenvanex.BLL
Imports Zenvanex.Web
Public Class Regsiter
    Inherits Zenvanex.Web.AjaxPage
    ''' <summary>
    ''' Validates one registration field, or registers the user, depending on the type parameter,
    ''' and always answers with a JSON array of one object holding msg and status.
    ''' </summary>
    Protected Overrides Function GetResponseString() As String
        Dim message As String = ""
        Dim status As Boolean = False
        Dim jsonArray As New System.Text.StringBuilder()
        Dim type As String = ""
        ' Each step guards against null, so a missing or empty type leaves "" and reaches Case
        ' Else.
        If Not Request Is Nothing AndAlso Not Request.Params("type") Is Nothing AndAlso Not Request.Params("type").ToString() = "" Then
            type = Request.Params("type").ToString()
        End If
        Select Case (type.ToLower)
            Case "register"
                message = Me.RegisterUser()
                ' status is True only when the returned message is exactly the "注册成功" text; any
                ' other text from Register counts as failure.
                status = (message = "注册成功")
                Exit Select
            Case "username"
                Dim str As String = Request.Params("UserName").ToString()
                ' Fixed values are passed for the two other arguments, and success here is
                ' MembershipEventStatus.SuccessUserName rather than 0 as in the other cases.
                Dim verifity = Web.Passport.Provider.VeritifyUserName(str, "888888", "888888", True)
                If verifity = Web.Passport.MembershipEventStatus.SuccessUserName Then
                    status = True
                End If
                message = Zenvanex.Web.Passport.Provider.GetMembershipEventStatusMessage(verifity)
                Exit Select
            Case "nick"
                Dim str As String = Request.Params("Nick").ToString()
                Dim verifity = Web.Passport.Provider.VerifityNick(str, "", True)
                ' A result of 0 means the nick can be used; any other code becomes text through
                ' GetMembershipEventStatusMessage.
                If verifity = 0 Then
                    status = True
                    message = "该昵称可以注册"
                Else
                    message = Zenvanex.Web.Passport.Provider.GetMembershipEventStatusMessage(verifity)
                End If
                Exit Select
            Case "password"
                Dim str1 As String = Request.Params("Password").ToString()
                ' A fixed user name is passed, and the same password fills both slots, so only
                ' that one password is checked here.
                Dim result = Web.Passport.Provider.CommonVerifity("admin", str1, str1)
                If result = 0 Then
                    status = True
                    message = "密码验证正确"
                Else
                    message = Zenvanex.Web.Passport.Provider.GetMembershipEventStatusMessage(result)
                End If

                Exit Select
            Case "password2"
                Dim str1 As String = Request.Params("Password").ToString()
                Dim str2 As String = Request.Params("Password2").ToString()
                ' Unlike the "password" case, the confirmation value goes in as the second
                ' argument, so the two entries are compared.
                Dim result = Web.Passport.Provider.CommonVerifity("admin", str1, str2)
                If result = 0 Then
                    message = "确认密码验证正确"
                    status = True
                Else
                    message = Zenvanex.Web.Passport.Provider.GetMembershipEventStatusMessage(result)
                End If

                Exit Select
            Case "passwordquestion"
                Dim str1 As String = Request.Params("PasswordQuestion").ToString()
                Dim result = Web.Passport.Provider.VerifityQuestion(str1)
                If result = 0 Then
                    message = "提示问题验证正确"
                    status = True
                Else
                    message = Zenvanex.Web.Passport.Provider.GetMembershipEventStatusMessage(result)
                End If

                Exit Select
            Case "passwordanswer"
                Dim str1 As String = Request.Params("PasswordAnswer").ToString()
                Dim result = Web.Passport.Provider.VerifityAnswer(str1)
                If result = 0 Then
                    message = "提示答案验证正确"
                    status = True
                Else
                    message = Zenvanex.Web.Passport.Provider.GetMembershipEventStatusMessage(result)
                End If
                Exit Select
            Case "email"
                Dim str1 As String = Request.Params("Email").ToString()
                Dim result = Web.Passport.Provider.VerifityEmail(str1, "", True)
                If result = 0 Then
                    message = "Email验证正确"
                    status = True
                Else
                    message = Zenvanex.Web.Passport.Provider.GetMembershipEventStatusMessage(result)
                End If
                Exit Select
            ' Unknown types return the "request type error" text with status False.
            Case Else
                message = "请求类型错误!"
                Exit Select
        End Select
        jsonArray.Append("[")
        jsonArray.Append("{")
        Append(jsonArray, "msg", message, True)
        ' status becomes "True" or "False" text, so the client reads a string rather than a JSON
        ' boolean.
        Append(jsonArray, "status", status.ToString(), False)
        jsonArray.Append("}")
        jsonArray.Append("]")
        Return jsonArray.ToString
    End Function
    ''' <summary>
    ''' Copies all seven registration fields from the request into a new User; Password2 is not
    ''' stored on the user but passed beside it, so Register can check the confirmation. The
    ''' returned text decides the caller's status.
    ''' </summary>
    Private Function RegisterUser() As String
        Dim message As String = ""
        Dim UserName As String = Request.Params("UserName").ToString()
        Dim Nick As String = Request.Params("Nick").ToString()
        Dim Password As String = Request.Params("Password").ToString()
        Dim Password2 As String = Request.Params("Password2").ToString()
        Dim PasswordQuestion As String = Request.Params("PasswordQuestion").ToString()
        Dim PasswordAnswer As String = Request.Params("PasswordAnswer").ToString()
        Dim Email As String = Request.Params("Email").ToString()
        Dim u As Zenvanex.BLL.User.User = Zenvanex.BLL.User.Provider.NewUser()
        u.UserName = UserName
        u.Nick = Nick
        u.Password = Password
        u.PasswordQuestion = PasswordQuestion
        u.PasswordAnswer = PasswordAnswer
        u.Email = Email
        message = Zenvanex.Web.Passport.Provider.Register(u, Password2)
        Return message
    End Function
End Class
