<%@ Application Language="VB" %>
<script runat="server">
    ' A page that needs a signed-in user (or a manager) throws Zenvanex.Web.UserException: the visitor
    ' goes to the sign-in page, the back office's one for /Management/, the members' one otherwise.
    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf Server.GetLastError().GetBaseException() Is Zenvanex.Web.UserException Then
            Server.ClearError()
            Response.Redirect(If(Request.Path.StartsWith("/Management/", StringComparison.OrdinalIgnoreCase), "/Login.aspx", Zenvanex.Analysis.DataBind.Items.PathCollection.Login))
        End If
    End Sub
</script>
