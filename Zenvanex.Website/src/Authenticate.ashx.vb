' Returns the signed-in user as a one-element JSON-style array: the passport cookie is decrypted
' into a user, whose name, looked-up user ID and manager flag become the object's fields.
Imports System.Web
Imports System.Web.Services
Imports Zenvanex.Web.Passport
Imports System.Text
Imports Zenvanex.Web

Public Class Authenticate
    Inherits Zenvanex.Web.AjaxPage

    Protected Overrides Function GetResponseString() As String
        Dim cookie As HttpCookie = Me.Request.Cookies(Zenvanex.Web.Passport.Provider.CookieName)
        ' With no passport cookie the response is an empty string rather than an array.
        If cookie Is Nothing Then Return ""
        Dim str As String = cookie.Value
        Dim user As Site.User = Zenvanex.Web.AuthenticateModule.Decrypt(str)
        Dim sb As New StringBuilder
        sb.Append("[")
        sb.Append("{")
        MyBase.Append(sb, "username", user.Name, True)
        MyBase.Append(sb, "userID", BLL.User.Provider.Users.GetUserIDByUserName(user.Name), False)
        MyBase.Append(sb, "manager", user.IsManager, False)
        sb.Append("}")
        sb.Append("]")
        Return sb.ToString
    End Function
End Class
