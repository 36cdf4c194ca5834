Imports System.Web
Imports System.Web.HttpServerUtility
Namespace Uploads
''' <summary>
''' Writes the Upload resource with {0} replaced by a call into the parent window. A missing or
''' empty "files" value calls __goBack. Otherwise it calls __doSubmit, with the value
''' JavaScript-encoded so quotes cannot end the string literal.
''' </summary>
Public NotInheritable Class UploadHandler
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim files As String = context.Request.QueryString("files")
        If ZenvaNex.String.IsNullOrEmpty(files) Then
            context.Response.Write(My.Resources.Upload.Replace("{0}", "window.parent.__goBack();"))
        Else
            context.Response.Write(My.Resources.Upload.Replace("{0}", "window.parent.__doSubmit('" & HttpUtility.JavaScriptStringEncode(files) & "');"))
        End If

    End Sub

    ''' <summary>
    ''' The handler keeps no instance state, so one instance may serve many requests.
    ''' </summary>
    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

End Class
End Namespace
