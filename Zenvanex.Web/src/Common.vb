Imports System.Web
Imports System.Text
Imports System.IO
Imports System.Text.RegularExpressions

Imports System.Net.Mail
Imports System.Web.Configuration


Public Class Common

#Region "判断字符"

    ''' <summary>
    ''' Reads a query string value of the current request with SafetyStr applied; a missing or empty
    ''' key yields String.Empty, so callers never get Nothing.
    ''' </summary>
    Public Shared Function q(ByVal s As String) As String
        If (HttpContext.Current.Request.QueryString(s) Is Nothing) OrElse HttpContext.Current.Request.QueryString(s) = "" Then
            Return String.Empty
        Else
            Return SafetyStr(HttpContext.Current.Request.QueryString(s).ToString())
        End If
    End Function

    ''' <summary>
    ''' 过滤SQL语句
    ''' </summary>
    ''' <param name="theString"></param>
    Public Shared Function SafetyStr(ByVal theString As String) As String
        ' Each listed character is removed, not escaped: single quote, semicolon, double quote,
        ' CR, LF, < and >; e.g. "a'b<c>" becomes "abc". Passing Nothing throws on Replace.
        Dim forStr As String() = _
        {"'", ";", Chr(34), Chr(13), Chr(10), "<",
         ">"}
        Dim i As Integer
        For i = 0 To forStr.Length - 1
            theString = theString.Replace(forStr(i), String.Empty)
        Next
        Return theString
    End Function

    ''' <summary>
    ''' 验证输入的数据是否与正则表达式匹配
    ''' </summary>
    ''' <param name="_express">表达式</param>
    ''' <param name="_value">需要验证的值</param>
    Public Shared Function QuickValidate(ByVal _express As String, ByVal _value As String) As Boolean
        ' The pattern is compiled before the length check, so a bad pattern throws even for an
        ' empty value, and an empty value always returns False.
        Dim myRegex As New Regex(_express)
        If _value.Length = 0 Then
            Return False
        End If
        Return myRegex.IsMatch(_value)
    End Function

    ''' <summary>
    ''' 检测是否存在非法字符
    ''' </summary>
    ''' <param name="str"></param>
    Public Shared Function CheckBadWord(ByVal str As String) As Boolean
        ' Keywords match as substrings ignoring case, so "selection" counts as bad; only or and
        ' and need whole words. The second pattern is a character class, where the | separators
        ' are literal and so also flag a pipe.
        Dim pattern As String = "select|insert|delete|from|count\(|drop table|update|truncate|asc\(|mid\(|char\(|xp_cmdshell|exec   master|netlocalgroup administrators|:|net user|" & Chr(34) & "|\bor\b|\band\b"
        If Regex.IsMatch(str, pattern, RegexOptions.IgnoreCase) OrElse Regex.IsMatch(str, "[-|;|,|\/|\(|\)|\[|\]|\}|\{|%|@|\*|!|\']") Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "File Manage"

    ''' <summary>
    ''' 判断文件是否存在
    ''' </summary>
    Public Shared Function FileExists(ByVal tempDir As String) As Boolean
        ' tempDir is appended to the application's physical root with no separator added, as in
        ' ReadFile and SaveFile.
        If (File.Exists(HttpContext.Current.Request.PhysicalApplicationPath + tempDir)) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 读文件
    ''' </summary>
    Public Shared Function ReadFile(ByVal tempDir As String) As String
        Try
            Using sr As New StreamReader(HttpContext.Current.Request.PhysicalApplicationPath + tempDir, Encoding.UTF8)
                Return sr.ReadToEnd()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 写入文件
    ''' </summary>
    Public Shared Sub SaveFile(ByVal TxtStr As String, ByVal tempDir As String)
        Try
            ' False overwrites any existing file instead of appending; the text is written as
            ' UTF-8.
            Using sw As New StreamWriter(HttpContext.Current.Request.PhysicalApplicationPath + tempDir, False, Encoding.UTF8)
                sw.Write(TxtStr)
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 删除硬盘上的文件
    ''' </summary>
    ''' <param name="file"></param>
    Public Shared Sub DeleteFile(ByVal file As String)
        ' An empty name or a missing file is a no-op. Unlike the other file methods, this one puts
        ' a backslash between the root and the name.
        If file.Length = 0 Then
            Return
        End If
        If System.IO.File.Exists(HttpContext.Current.Request.PhysicalApplicationPath & "\" & file) Then
            System.IO.File.Delete(HttpContext.Current.Request.PhysicalApplicationPath & "\" & file)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' 使用邮件找回密码
    ''' </summary>
    ''' <param name="user"></param>
    Public Shared Sub FindPassword(ByVal user As BLL.User.IUser)
        ' The sender comes from the FormAddress app setting and the recipient is the user's stored
        ' Email.
        Dim from As String = WebConfigurationManager.AppSettings("FormAddress")
        Dim [to] As String = user.Email

        Dim message As New MailMessage(from, [to])
        message.Subject = "示例科技 V50 - " & user.UserName & " - 找回密码 邮件"

        Dim strBody As String = My.Resources.Email

        ' Plain Replace fills {0} with the user name and {1} with the decrypted password, so any
        ' other braces in the template are left as they are.
        strBody = strBody.Replace("{0}", user.UserName)
        strBody = strBody.Replace("{1}", Passport.Provider.DecryptPassword(user.Password))

        message.Body = strBody

        '发送邮件
        SendEmail(message)
    End Sub

    Public Shared Sub SendEmail(ByVal message As MailMessage)
        ' The server and credentials come from app settings. Send is synchronous and its failures
        ' propagate to the caller, FindPassword included.
        Dim client As New SmtpClient(WebConfigurationManager.AppSettings("EmailSMTPServer"))
        client.Credentials = New System.Net.NetworkCredential(WebConfigurationManager.AppSettings("SMTPUserName"), WebConfigurationManager.AppSettings("SMTPPwd"))

        client.Send(message)
    End Sub

End Class
