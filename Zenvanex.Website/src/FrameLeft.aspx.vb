''' <summary>
''' A management page whose load handler adds nothing beyond ManagePage.
''' </summary>
Public Class FrameLeft
    Inherits Zenvanex.Web.ManagePage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


    End Sub

End Class
