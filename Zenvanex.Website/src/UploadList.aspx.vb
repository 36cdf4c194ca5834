Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Zenvanex.Web
Partial Public Class UploadList
    Inherits UserPage

    ''' <summary>
    ''' Load does nothing here; any behaviour comes from the markup and the inherited UserPage.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
