Imports System.Web.UI

<Assembly: WebResource("Zenvanex.FrameNav.js", "text/javascript")> 
<Assembly: WebResource("Zenvanex.js", "text/javascript")> 

''' <summary>
''' 客户端消息框 (alert)
''' </summary>
''' <remarks>其程序集带有后台框架页的脚本资源 Zenvanex.FrameNav.js。</remarks>
Public Class MessageBox

    ''' <summary>
    ''' Protected so the class is not created directly, yet MsgBox can inherit it.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' 显示消息
    ''' </summary>
    Public Shared Sub Show(ByVal page As System.Web.UI.Page, ByVal type As Type, ByVal msg As String)
        ' Both methods use the key MsgBox, so for one type only the first message registered in a
        ' request is emitted and later ones are ignored.
        page.ClientScript.RegisterStartupScript(type, "MsgBox", "alert('" & ToScript(msg) & "');", True)
    End Sub

    ''' <summary>
    ''' 显示消息后转到指定地址
    ''' </summary>
    Public Shared Sub ShowAndRedirect(ByVal page As System.Web.UI.Page, ByVal type As Type, ByVal msg As String, ByVal url As String)
        page.ClientScript.RegisterStartupScript(type, "MsgBox", "alert('" & ToScript(msg) & "');window.location.href='" & ToScript(url) & "';", True)
    End Sub

    Private Shared Function ToScript(ByVal s As String) As String
        If s Is Nothing Then Return ""
        ' Backslashes are doubled first so the ones added before quotes are not doubled again; CR
        ' is dropped and LF becomes \n, e.g. a'b then CR LF then c becomes a\'b\nc.
        Return s.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "").Replace(vbLf, "\n")
    End Function

End Class

''' <summary>
''' 客户端消息框
''' </summary>
Public NotInheritable Class MsgBox
    Inherits MessageBox
End Class
