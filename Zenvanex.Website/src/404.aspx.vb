' Serves the not-found page: on load it turns the decoded query string into an HTML-encoded
' message in OldUrl, and before rendering it registers a client-side countdown that ticks once a
' second and then sends the browser to the site index.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Zenvanex.Analysis.DataBind
Imports ZenvaNex

Partial Class _404

    Inherits System.Web.UI.Page
    Public OldUrl As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim _QueryString As String = Server.UrlDecode(Request.QueryString.ToString)
        ' A semicolon at index 0 fails the > 0 test and falls to the else branch; for
        ' "404;/old.aspx" the message shows "/old.aspx", the segment at Split index 1.
        If (Not [String].IsNullOrEmpty(_QueryString)) AndAlso (_QueryString.IndexOf(";"c) > 0) Then
            Me.OldUrl = OldUrl & "<br />您访问的网址 : " & HttpUtility.HtmlEncode(_QueryString.Split(";"c)(1)) & "&nbsp;&nbsp;不存在!"
        Else
            Me.OldUrl = HttpUtility.HtmlEncode(_QueryString)
        End If

    End Sub

    Private Sub Page_PreRenderComplete(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRenderComplete
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("function __doTimer(){")
        sb.AppendLine("var obj = Zenvanex.$('page-errors-timer');")
        sb.AppendLine("var time = obj.innerHTML;")
        sb.AppendLine("if (time > 0){")
        sb.AppendLine("obj.innerHTML = time - 1;")
        sb.AppendLine("window.setTimeout('__doTimer()',1000);")
        sb.AppendLine("}")
        sb.AppendLine("else{")
        sb.AppendLine("window.location.href='" & Zenvanex.Analysis.DataBind.Items.PathCollection.Index & "';")
        sb.AppendLine("}")
        sb.AppendLine("}")

        '//注册js
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "", sb.ToString, True)

        ' Starts the first tick; after that __doTimer schedules itself each second until the
        ' element's number reaches zero.
        ClientScript.RegisterStartupScript(Me.GetType(), "Timer", "window.setTimeout('__doTimer()',1000);", True)
    End Sub

End Class
