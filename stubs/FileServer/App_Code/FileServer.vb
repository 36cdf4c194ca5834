' stubs/FileServer: stand-in for the site's file server (DT_Media_Servers.Domain, "/FileServer/"),
' which is not in the repo. Served as a second application by the site's fastcgi-mono-server4.
' Upload.axd?returnurl=  takes the files Zenvanex.Web.Controls.FileUpload posts (field "file"), saves
'                        each into Uploads/ as <new name>.<ext> and redirects to returnurl?files=a.ext,b.ext
' Image.axd?file=<name>  the thumbnails DT_ConvertServer made of a media (Images/<name>*.jpg), comma-separated
' Delete.axd?file=/Images/<n>&returnurl=  deletes Images/<n> and redirects to returnurl
' Its folders are those of DT_Setting's Zenvanex.ServerSite (setup-converter.sh makes them): Uploads/, Images/,
' Medias/Uploads/streams/_definst_/ (FLV) with 3GP/ and MP4/, and Dgv/, Dgp/; nginx serves them under /FileServer/.
Imports System.IO

Namespace FileServer

    Public Class UploadHandler
        Implements IHttpHandler

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim names As New List(Of String)
            For i As Integer = 0 To context.Request.Files.Count - 1
                Dim f As HttpPostedFile = context.Request.Files(i)
                If f.ContentLength = 0 Then Continue For
                Dim name As String = Guid.NewGuid().ToString("N") & Path.GetExtension(f.FileName).ToLower()
                f.SaveAs(context.Server.MapPath("~/Uploads/" & name))
                names.Add(name)
            Next
            Dim url As String = context.Request.QueryString("returnurl")
            If names.Count > 0 Then url &= If(url.Contains("?"), "&", "?") & "files=" & String.Join(",", names)
            context.Response.Redirect(url, False)
        End Sub

        Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class ImageHandler
        Implements IHttpHandler

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim name As String = Path.GetFileName(context.Request.QueryString("file"))
            Dim folder As String = context.Server.MapPath("~/Images/")
            Dim images As New List(Of String)
            If name <> "" AndAlso Directory.Exists(folder) Then
                For Each f As String In Directory.GetFiles(folder)
                    Dim n As String = Path.GetFileName(f)
                    If n.StartsWith(name, StringComparison.OrdinalIgnoreCase) AndAlso n.EndsWith(".jpg", StringComparison.OrdinalIgnoreCase) Then images.Add(n)
                Next
            End If
            images.Sort(StringComparer.OrdinalIgnoreCase)
            context.Response.ContentType = "text/plain"
            context.Response.Write(String.Join(",", images))
        End Sub

        Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class DeleteHandler
        Implements IHttpHandler

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim file As String = context.Request.QueryString("file")
            Dim full As String = Path.GetFullPath(context.Server.MapPath("~/") & file.TrimStart("/"c))
            If full.StartsWith(context.Server.MapPath("~/Images/")) AndAlso IO.File.Exists(full) Then IO.File.Delete(full)
            context.Response.Redirect(context.Request.QueryString("returnurl"), False)
        End Sub

        Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property
    End Class

End Namespace
