Imports System.Web
Imports System.Web.HttpServerUtility
Namespace Uploads
''' <summary>
''' Writes the Page resource, where {0} becomes the Uploader.axd URL with uploadId and t
''' URL-encoded, and {1} becomes w HTML-encoded. The Uploader control points its iframe at this
''' handler.
''' </summary>
Public NotInheritable Class UploaderListHandler
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.Write(My.Resources.Page.Replace("{0}", "/Uploader.axd?uploadId=" & HttpUtility.UrlEncode(context.Request.QueryString("uploadId")) & "&t=" & HttpUtility.UrlEncode(context.Request.QueryString("t"))).Replace("{1}", HttpUtility.HtmlEncode(context.Request.QueryString("w"))))
    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

End Class
End Namespace
