' Top frame of the management area: it adds the FrameNav script to the page and logs the user out
' through LinkButton1.
Imports Zenvanex.Analysis.DataBind.Items
Public Class FrameTop
    Inherits Zenvanex.Web.ManagePage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


    End Sub
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        ' The script is an embedded resource found in the assembly of Web.MessageBox.
        Me.Page.ClientScript.RegisterClientScriptInclude("Zenvanex.FrameNav.js", Me.Page.ClientScript.GetWebResourceUrl(GetType(Web.MessageBox), "Zenvanex.FrameNav.js"))
    End Sub
    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinkButton1.Click
        Web.Passport.Provider.Logout()
        ' After logout the user lands on Errors.aspx with a success message and the index path as
        ' return URL.
        Response.Redirect("~/Errors.aspx?v=3&returnurl=" & PathCollection.Index & "&msg=成功退出!")
    End Sub
End Class
