Imports System.Xml.Serialization
Imports System.Web
Imports System.Web.Security
Imports System.Security.Principal
Imports ZenvaNex
Imports Zenvanex.BLL.User
Namespace Passport
    ''' <summary>
    ''' Static membership helpers: they validate registration and profile input, encrypt passwords
    ''' with PASS_KEY and PASS_IV, count failed logins toward lockout, and issue or clear the login
    ''' cookie through AuthenticateModule. Every setting is read from appSettings once, when the
    ''' type is first used.
    ''' </summary>
    Public NotInheritable Class Provider

#Region "Encryption Keys"
        ' appSettings of web.config: hex TripleDES keys (48 digits) and IVs (16 digits).
        Friend Shared ReadOnly PASS_KEY As String = System.Web.Configuration.WebConfigurationManager.AppSettings("PassportPassKey")
        ''' <summary>
        ''' Stored passwords are compared as ciphertext made with these values, so changing PASS_KEY
        ''' or PASS_IV stops existing passwords from matching.
        ''' </summary>
        Friend Shared ReadOnly PASS_IV As String = System.Web.Configuration.WebConfigurationManager.AppSettings("PassportPassIV")
        ''' <summary>
        ''' COOKIE_KEY and COOKIE_IV are read by AuthenticateModule to encrypt and decrypt the login
        ''' ticket.
        ''' </summary>
        Friend Shared ReadOnly COOKIE_KEY As String = System.Web.Configuration.WebConfigurationManager.AppSettings("PassportCookieKey")
        Friend Shared ReadOnly COOKIE_IV As String = System.Web.Configuration.WebConfigurationManager.AppSettings("PassportCookieIV")
#End Region

#Region "Regular Expression"
        ''' <summary>
        ''' A name is one letter, digit or character of the escaped range, then 2 to 31 of the same
        ''' plus underscore: 3 to 32 characters, never starting with an underscore. For example, ab
        ''' fails and a_b passes.
        ''' </summary>
        Public Const UsernameRegularExpression As String = "[\u4e00-\u9fa5a-zA-Z0-9]{1}[\u4e00-\u9fa5a-z0-9A-Z_]{2,31}"
        Public Const UserNickRegularExpression As String = "\w{1,16}"
        ''' <summary>
        ''' Dot excludes newline; passwords are 6 to 32 characters, and questions and answers are 4
        ''' to 32.
        ''' </summary>
        Public Const PasswordRegularExpression As String = ".{6,32}"
        Public Const QuestionRegularExpression As String = ".{4,32}"
        Public Const AnswerRegularExpression As String = ".{4,32}"
        Public Const EmailRegularExpression As String = "\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*"
#End Region

#Region "Aurthentication Cookie"
        Public Shared CookieName As String = System.Web.Configuration.WebConfigurationManager.AppSettings("PassportCookieName")
        ''' <summary>
        ''' Minutes; AuthenticateModule adds it to the issue time to get the ticket and cookie
        ''' expiry.
        ''' </summary>
        Public Shared CookieTimeout As Integer = CInt(System.Web.Configuration.WebConfigurationManager.AppSettings("PassportCookieTimeout"))
        Public Shared CookieSlidingExpiration As Boolean = CBool(ZenvaNex.String.ToFirstUpper(System.Web.Configuration.WebConfigurationManager.AppSettings("CookieSlidingExpiration")))
        ''' <summary>
        ''' LoginPoint is added to Point on each successful login; AttemptWindow is in minutes;
        ''' MaxInvalidAttempts is the failure count that locks an account.
        ''' </summary>
        Private Shared LoginPoint As Integer = CInt(System.Web.Configuration.WebConfigurationManager.AppSettings("LoginPoint"))
        Private Shared AttemptWindow As Integer = CInt(System.Web.Configuration.WebConfigurationManager.AppSettings("AttemptWindow"))
        Private Shared MaxInvalidAttempts As Integer = CInt(System.Web.Configuration.WebConfigurationManager.AppSettings("MaxInvalidAttempts"))
#End Region

        Public Shared Function Register(ByVal user As Zenvanex.BLL.User.User, ByVal pwd2 As String) As String
            ' Checks stop at the first failure, and its status is returned as a message.
            Dim status As MembershipEventStatus = VerityfyBefore(user, pwd2, True)
            If status <> MembershipEventStatus.Success Then
                Return Passport.Provider.GetMembershipEventStatusMessage(status)
            Else
                '加密密码
                user.Password = Passport.Provider.EncryptPassword(user.Password)
                ' New accounts take IsApproved from appSettings UserIsApproved.
                user.IsApproved = CBool(System.Web.Configuration.WebConfigurationManager.AppSettings("UserIsApproved"))
                ' CreateInstance takes no argument, so the record to save is passed through the
                ' shared Users.Data just before.
                Zenvanex.BLL.User.Provider.Users.Data = user
                ' Login below is given pwd2 because user.Password now holds ciphertext, and
                ' validation required pwd2 to equal the plain password. Login's status is ignored,
                ' so an unapproved account is still reported as registered, only not signed in.
                If Zenvanex.BLL.User.Provider.Users.CreateInstance() Then
                    '自动登录
                    Passport.Provider.Login(user.UserName, pwd2)
                    Zenvanex.BLL.DTCount.Provider.CountService.UpdateRegisterCount(DateTime.Now)
                    Return "注册成功"
                Else
                    Return "注册失败"
                End If
            End If
        End Function

        Public Shared Function ModifyUserInfo(ByVal user As Zenvanex.BLL.User.User) As String
            '传入的是已保存(加密)的密码
            user.Password = Passport.Provider.DecryptPassword(user.Password)
            ' The stored password is decrypted first so the password pattern runs on plain text;
            ' passing it as its own confirmation makes the equality check always agree. False
            ' skips the duplicate-username lookup and is passed on to the nick and email checks.
            Dim status As MembershipEventStatus = VerityfyBefore(user, user.Password, False)
            If status <> MembershipEventStatus.Success Then
                Return Passport.Provider.GetMembershipEventStatusMessage(status)
            Else
                '加密密码
                user.Password = Passport.Provider.EncryptPassword(user.Password)
                ' Same hand-off as Register: Users.Data must hold the user before UpdateInstance.
                Zenvanex.BLL.User.Provider.Users.Data = user
                If Zenvanex.BLL.User.Provider.Users.UpdateInstance(True) Then
                    Return "更新成功"
                Else
                    Return "更新失败"
                End If
            End If
        End Function

        '登录
        Public Shared Function Login(ByVal userName As String, ByVal passWord As String) As MembershipEventStatus

            ' Stays ProviderError whenever saving through Users.Login fails, on either branch.
            Dim status As MembershipEventStatus = MembershipEventStatus.ProviderError
            ' The password is its own confirmation here, so only emptiness and patterns are
            ' checked.
            Dim vs As MembershipEventStatus = CommonVerifity(userName, passWord, passWord)
            If vs <> MembershipEventStatus.Success Then
                status = vs
            Else
                Dim encPassword As String
                Dim tUser As New Zenvanex.BLL.User.User
                tUser = Zenvanex.BLL.User.Provider.Users.GetUserByName(userName)
                If tUser Is Nothing Then
                    status = MembershipEventStatus.InvalidUserName
                Else
                    ' Approval is checked before lockout, and both before the password, so
                    ' attempts on a locked account are never counted.
                    If Not tUser.IsApproved Then
                        status = MembershipEventStatus.UnApproved
                    ElseIf tUser.IsLockedOut Then
                        status = MembershipEventStatus.IsLockedOut
                    Else
                        '加密密码
                        encPassword = Passport.Provider.EncryptPassword(passWord)
                        ' A match rests on EncryptPassword producing the same ciphertext for the
                        ' same input with the fixed key and IV.
                        If encPassword = tUser.Password Then
                            '成功后重置相应参数
                            If (tUser.FailedPasswordAttemptCount > 0) OrElse (tUser.LastLockoutDate.AddMinutes(AttemptWindow) >= DateTime.Now) Then
                                ' Resets when there were earlier failures or the last lockout is
                                ' within AttemptWindow minutes; e.g. with a window of 30 and a
                                ' lockout at 10:00, a login at 10:20 resets.
                                tUser.FailedPasswordAttemptCount = 0
                            End If
                            '添加积分
                            tUser.Point += LoginPoint
                            '更新相关属性
                            Zenvanex.BLL.DTCount.Provider.CountService.UpdateLoginCount(DateTime.Now)
                            ' Users.Login saves the counters and points; the cookie is issued only
                            ' if that save succeeds.
                            If Zenvanex.BLL.User.Provider.Users.Login(tUser) Then
                                '设置登录以及过期cookies，写入用户名为登录名
                                AuthenticateModule.SetAuthCookie(userName)
                                status = MembershipEventStatus.Success
                            Else
                            End If
                        Else
                            tUser.FailedPasswordAttemptCount += 1
                            tUser.FailedPasswordAttemptWindowStart = DateTime.Now
                            ' Lockout triggers when the count reaches exactly MaxInvalidAttempts:
                            ' with 5, the fifth wrong password locks the account and clears the
                            ' count. FailedPasswordAttemptWindowStart is written but not read in
                            ' this method.
                            If tUser.FailedPasswordAttemptCount = MaxInvalidAttempts Then
                                tUser.IsLockedOut = True
                                tUser.FailedPasswordAttemptCount = 0
                                tUser.LastLockoutDate = DateTime.Now
                            End If
                            If Zenvanex.BLL.User.Provider.Users.Login(tUser) Then
                                ' InvalidPassword is reported only after the updated counters are
                                ' saved.
                                status = MembershipEventStatus.InvalidPassword
                            Else

                            End If
                        End If
                    End If
                End If
            End If

            Return status
        End Function

        ' 退出登录
        Public Shared Function Logout() As Boolean
            ' Always reports True; SignOut clears the cookie and Context.User for this request.
            AuthenticateModule.SignOut()

            Return True
        End Function

        Public Shared Function ChangePwd(ByVal oldPwd As String, ByVal newPwd As String, ByVal newEmail As String, ByVal userName As String) As String
            Dim user As Zenvanex.BLL.User.User = Zenvanex.BLL.User.Provider.Users.GetUserByName(userName)
            Dim strPwd As String = Passport.Provider.EncryptPassword(oldPwd)
            ' Compared as ciphertext, as in Login; a mismatch here does not touch the
            ' failed-attempt count.
            If strPwd = user.Password Then
                user.Password = Passport.Provider.EncryptPassword(newPwd)
                ' An empty newEmail keeps the current Email; newPwd gets no pattern check here.
                If newEmail <> "" Then
                    user.Email = newEmail
                End If

                Zenvanex.BLL.User.Provider.Users.Data = user
                If Zenvanex.BLL.User.Provider.Users.UpdateInstance(True) Then
                    Return "更新成功!"
                Else
                    Return "更新失败!"
                End If
            Else
                Return "旧密码输入有误!"
            End If

        End Function


        ''' <summary>
        ''' The order is nick, username and password, email, question, answer; the first non-success
        ''' status is returned.
        ''' </summary>
        Public Shared Function VerityfyBefore(ByVal user As Zenvanex.BLL.User.User, ByVal pwd As String, Optional ByVal isRegister As Boolean = True) As MembershipEventStatus
            Dim nick As String = user.Nick
            Dim v As MembershipEventStatus = VerifityNick(nick, user.UserName, isRegister)
            If v <> MembershipEventStatus.Success Then
                Return v
            End If
            v = VeritifyUserName(user.UserName, user.Password, pwd, isRegister)
            ' The username step reports SuccessUserName rather than Success, hence the different
            ' comparison.
            If v <> MembershipEventStatus.SuccessUserName Then
                Return v
            End If
            Dim email As String = user.Email
            v = VerifityEmail(email, user.UserName, isRegister)
            If v <> MembershipEventStatus.Success Then
                Return v
            End If
            Dim q As String = user.PasswordQuestion
            v = VerifityQuestion(q)
            If v <> MembershipEventStatus.Success Then
                Return v
            End If
            Dim a As String = user.PasswordAnswer
            v = VerifityAnswer(a)
            If v <> MembershipEventStatus.Success Then
                Return v
            End If
            Return MembershipEventStatus.Success
        End Function

#Region "验证方法"
        Public Shared Function VeritifyUserName(ByVal userName As String, ByVal pwd As String, ByVal pwd2 As String, Optional ByVal isRegister As Boolean = True) As MembershipEventStatus
            Dim status As MembershipEventStatus = CommonVerifity(userName, pwd, pwd2)
            If status <> MembershipEventStatus.Success Then
                Return status
            End If
            ' And does not short-circuit, so the ID lookup runs even when isRegister is False; its
            ' result is simply ignored then.
            If isRegister And Zenvanex.BLL.User.Provider.Users.GetUserIDByUserName(userName) <> "" Then
                Return MembershipEventStatus.DuplicateUserName
            End If
            Return MembershipEventStatus.SuccessUserName
        End Function
        ''' <summary>
        ''' Checks in order: name empty, name pattern, password empty, password pattern,
        ''' confirmation empty, confirmation pattern, equality. VB's = treats Nothing as empty, so a
        ''' null name returns NullUsername. For example, name abc with passwords 123456 and 123457
        ''' gives NotMatchAllPassword.
        ''' </summary>
        Public Shared Function CommonVerifity(ByVal userName As String, ByVal passWord As String, ByVal pwd2 As String) As MembershipEventStatus
            If userName = "" Then
                Return MembershipEventStatus.NullUsername
            End If
            '合法性检查
            If ZenvaNex.String.MatchValue(userName, UsernameRegularExpression) <> userName Then
                ' Passes only when MatchValue gives back the whole input unchanged, so the pattern
                ' must cover every character; the same test is used for every field below.
                Return MembershipEventStatus.NotMatchUsername
            End If

            If passWord = "" Then
                Return MembershipEventStatus.NullPassword
            Else
                If ZenvaNex.String.MatchValue(passWord, PasswordRegularExpression) <> passWord Then
                    Return MembershipEventStatus.NotMatchPassword
                End If
            End If
            '再次密码判断
            If pwd2 = "" Then
                Return MembershipEventStatus.NullRePassword
            End If
            If ZenvaNex.String.MatchValue(pwd2, PasswordRegularExpression) <> pwd2 Then
                Return MembershipEventStatus.NotMatchRePassword
            Else
                If pwd2 <> passWord Then
                    Return MembershipEventStatus.NotMatchAllPassword
                End If
            End If
            Return MembershipEventStatus.Success

        End Function

        Public Shared Function VerifityNick(ByVal nick As String, Optional ByVal userName As String = "", Optional ByVal isRegister As Boolean = True) As MembershipEventStatus
            If nick = "" Then
                '昵称为空
                Return MembershipEventStatus.NullUserNick
            Else
                If ZenvaNex.String.MatchValue(nick, UserNickRegularExpression) <> nick Then
                    '格式错误
                    Return MembershipEventStatus.NotMatchUserNick
                Else
                    ' Duplicate detection is delegated to IsExsitNick, with userName and
                    ' isRegister passed through.
                    If Zenvanex.BLL.User.Provider.Users.IsExsitNick(nick, userName, isRegister) Then
                        Return MembershipEventStatus.DuplicateUserNick
                    Else
                        Return MembershipEventStatus.Success
                    End If
                End If
            End If
        End Function

        Public Shared Function VerifityEmail(ByVal email As String, Optional ByVal userName As String = "", Optional ByVal isRegister As Boolean = True) As MembershipEventStatus
            If email = "" Then
                Return MembershipEventStatus.NullEmail
            Else
                If ZenvaNex.String.MatchValue(email, EmailRegularExpression) <> email Then
                    Return MembershipEventStatus.NotMatchEmail
                Else
                    ' The same duplicate hand-off applies to email as to the nick.
                    If Zenvanex.BLL.User.Provider.Users.IsExsitEmail(email, userName, isRegister) Then
                        Return MembershipEventStatus.DuplicateEmail
                    Else
                        Return MembershipEventStatus.Success
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Questions and answers get only empty and pattern checks, with no duplicate lookup.
        ''' </summary>
        Public Shared Function VerifityQuestion(ByVal _PasswordQuestion As String) As MembershipEventStatus
            If _PasswordQuestion = "" Then '"提示问题为空"
                Return MembershipEventStatus.NullQuestion
            Else
                If ZenvaNex.String.MatchValue(_PasswordQuestion, QuestionRegularExpression) <> _PasswordQuestion Then '"问题格式错误"
                    Return MembershipEventStatus.NotMatchQuestion
                Else
                    Return MembershipEventStatus.Success
                End If
            End If
        End Function

        Public Shared Function VerifityAnswer(ByVal _PasswordAnswer As String) As MembershipEventStatus
            If _PasswordAnswer = "" Then '"提示答案为空"
                Return MembershipEventStatus.NullAnswer
            Else
                If ZenvaNex.String.MatchValue(_PasswordAnswer, AnswerRegularExpression) <> _PasswordAnswer Then
                    '"答案格式错误" 
                    Return MembershipEventStatus.NotMatchAnswer
                Else
                    Return MembershipEventStatus.Success
                End If
            End If
        End Function
#End Region


        ''' <summary>
        ''' Stored passwords are kept as this reversible ciphertext; DecryptPassword recovers the
        ''' plain text for ModifyUserInfo.
        ''' </summary>
        Public Shared Function EncryptPassword(ByVal pwd As String) As String
            Return ZenvaNex.String.Encrypt(pwd, PASS_KEY, PASS_IV)
        End Function

        Public Shared Function DecryptPassword(ByVal pwd As String) As String
            Return ZenvaNex.String.Decrypt(pwd, PASS_KEY, PASS_IV)
        End Function

        ''' <summary>
        ''' Statuses without a Case, such as ProviderError, fall to Case Else and give an empty
        ''' string.
        ''' </summary>
        Public Shared Function GetMembershipEventStatusMessage(ByVal status As MembershipEventStatus) As String
            Dim str As String = ""
            Select Case status
                Case MembershipEventStatus.Success
                    str = "登录成功"
                Case MembershipEventStatus.SuccessUserName
                    str = "用户名可以注册"
                Case MembershipEventStatus.InvalidPassword
                    str = "密码错误"
                Case MembershipEventStatus.InvalidUserName
                    str = "用户名不存在"
                Case MembershipEventStatus.DuplicateUserName
                    str = "用户名已存在"
                Case MembershipEventStatus.DuplicateEmail
                    str = "邮箱已存在"
                Case MembershipEventStatus.DuplicateUserNick
                    str = "昵称已存在"
                Case MembershipEventStatus.SuccessUserName
                    str = "用户名可以注册"
                Case MembershipEventStatus.IsLockedOut
                    str = "用户已锁定"
                Case MembershipEventStatus.UnApproved
                    str = "用户未审核"
                Case MembershipEventStatus.NotMatchUserNick
                    str = "昵称格式错误"
                Case MembershipEventStatus.NotMatchPassword
                    str = "密码格式错误"
                Case MembershipEventStatus.NotMatchUsername
                    str = "用户名格式错误"
                Case MembershipEventStatus.NotMatchUserNick
                    str = "昵称格式错误"
                Case MembershipEventStatus.NotMatchAnswer
                    str = "密码提示答案格式错误"
                Case MembershipEventStatus.NotMatchQuestion
                    str = "密码提示问题格式错误"
                Case MembershipEventStatus.NotMatchEmail
                    str = "Email格式错误"
                Case MembershipEventStatus.NullPassword
                    str = "密码为空"
                Case MembershipEventStatus.NullUsername
                    str = "用户名为空"
                Case MembershipEventStatus.NullQuestion
                    str = "密码提示问题为空"
                Case MembershipEventStatus.NullAnswer
                    str = "密码提示答案为空"
                Case MembershipEventStatus.NullEmail
                    str = "Email为空"
                Case MembershipEventStatus.NullUserNick
                    str = "用户昵称为空"
                Case MembershipEventStatus.NullRePassword
                    str = "确认密码为空"
                Case MembershipEventStatus.NotMatchRePassword
                    str = "确认密码格式错误"
                Case MembershipEventStatus.NotMatchAllPassword
                    str = "二次密码输入不一致"
                Case Else
            End Select

            Return str
        End Function


    End Class

End Namespace
