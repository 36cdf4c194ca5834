Imports System.IO
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports Zenvanex.Web.Upload
Namespace Uploads
''' <summary>
''' Saves the posted images into ~/Uploads/&lt;user&gt;/&lt;t&gt;/ and answers with the Upload
''' resource carrying an alert script. On failure the script goes back in history; on success it
''' reloads the parent page.
''' </summary>
Public NotInheritable Class UploaderHandler
    Implements System.Web.IHttpHandler
    Sub ProcessRequest(ByVal context As System.Web.HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        ' Nothing means no upload was received. That check runs before authentication, so an
        ' anonymous empty post gets the "choose a file" message.
        Dim uploads As UploadedFileCollection = HttpUploadModule.GetUploadedFiles()
        If uploads Is Nothing Then
            context.Response.Write(My.Resources.Upload.Replace("{0}", "alert('请选择要上传的文件');window.history.go(-1);"))
            Return
        End If
        If Not (context.User.Identity.IsAuthenticated) Then
            context.Response.Write(My.Resources.Upload.Replace("{0}", "alert('匿名用户不允许上传');window.history.go(-1);"))
            Return
        End If
        ' Each level is created if missing: the Uploads root, then the user folder, then the type
        ' folder.
        Dim dirPath As String = "~/Uploads/"
        dirPath = context.Server.MapPath(dirPath)
        If Not Directory.Exists(dirPath) Then
            Directory.CreateDirectory(dirPath)
        End If
        dirPath = "~/Uploads/" & context.User.Identity.Name & "/"
        dirPath = context.Server.MapPath(dirPath)
        If Not Directory.Exists(dirPath) Then
            Directory.CreateDirectory(dirPath)
        End If
        ' The user folder, normalised to end with one separator, is the prefix that the type
        ' folder must fall under.
        Dim userDir As String = Path.GetFullPath(dirPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim type As String = context.Request.QueryString("t")
        If ZenvaNex.String.IsNullOrEmpty(type) Then
            context.Response.Write(My.Resources.Upload.Replace("{0}", "alert('上传类型不能为空');window.history.go(-1);"))
            Return
        End If
        dirPath = "~/Uploads/" & context.User.Identity.Name & "/" & type & "/"
        dirPath = context.Server.MapPath(dirPath)
        ' Rejects a t that resolves outside the user folder. For example, t="../x" maps to
        ' Uploads\x\, which does not start with Uploads\<user>\.
        If Not (Path.GetFullPath(dirPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar).StartsWith(userDir, StringComparison.OrdinalIgnoreCase) Then
            context.Response.Write(My.Resources.Upload.Replace("{0}", "alert('上传类型不正确');window.history.go(-1);"))
            Return
        End If
        If Not Directory.Exists(dirPath) Then
            Directory.CreateDirectory(dirPath)
        End If



        Dim files As String = ""
        For Each uploadedFile As UploadedFile In uploads
            Dim extname As String = Path.GetExtension(uploadedFile.ClientName)
            If ZenvaNex.String.IsNullOrEmpty(extname) Then
                Continue For
            End If
            ' Only .gif, .jpg and .png pass. ToLower lets ".JPG" through, while ".jpeg" is
            ' skipped.
            If Array.IndexOf(".gif .jpg .png".Split(" "c), extname.ToLower()) = -1 Then
                Continue For
            End If
            ' The stored name is a prefix from the ZenvaNex helpers applied to the current time,
            ' then the file's collection index padded to three digits (index 7 gives "007"), then
            ' the original extension.
            Dim dd As String = ZenvaNex.String.ToRndString(ZenvaNex.Date.ToFixString(Date.Now), 100, 999)
            Dim index As Integer = uploads.IndexOf(uploadedFile)
            Dim tempValue As String = dd & index.ToString.PadLeft(3, "0"c) & extname
            ' The path is rebuilt with a trailing "\" trimmed and re-added, so exactly one
            ' backslash separates folder and name.
            uploadedFile.SaveAs(context.Server.MapPath("~/Uploads/" & context.User.Identity.Name & "/" & type & "/").TrimEnd("\"c) & "\" & tempValue)
            files &= tempValue & ","
        Next
        files = files.TrimEnd(","c)

        ' An empty list means every file was skipped for its extension, so nothing was saved.
        If ZenvaNex.String.IsNullOrEmpty(files) Then
            context.Response.Write(My.Resources.Upload.Replace("{0}", "alert('上传失败，请检查文件类型');window.history.go(-1);"))
        Else
            ' Reloading the parent makes the Uploader's OnLoad list the new files.
            context.Response.Write(My.Resources.Upload.Replace("{0}", "alert('上传成功');window.parent.location=window.parent.location;"))
        End If

    End Sub
    ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

End Class
End Namespace
