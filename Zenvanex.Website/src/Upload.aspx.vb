Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols

Imports Zenvanex.Web.Uploads
Imports Zenvanex.Common
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Upload 的摘要说明
''' </summary>
Public Class Upload
    Inherits Zenvanex.Web.AjaxPage

    ''' <summary>
    ''' Saves the posted FileData file into the requested folder and logs each step to Log1.txt in
    ''' the application root. It returns '1' on success and '0' on any failure.
    ''' </summary>
    Protected Overrides Function GetResponseString() As String
        Dim fileDate As HttpPostedFile = Request.Files("FileData")
        ' folder is a virtual path from the request. The appended backslashes are joined directly
        ' to the file name below.
        Dim fileName As String = Server.MapPath(Request("folder") + "\\")
        Dim _path As String = fileName

        Dim LogFile As String = System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "" + "Log1.txt"

        Dim log As StreamWriter = New StreamWriter(LogFile, True, System.Text.Encoding.UTF8)
        Dim containt As String = "---------------------------------------" + vbCrLf + "DateTime : " + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + vbCrLf + "path : "
        _path = containt + Me.Request.Files.Count.ToString()
        _path = _path + vbCrLf
        Try
            log.Write(_path)
            log.Close()
        Catch ex As Exception
            Throw ex
        End Try

        ' The first entry, a timestamp and the count of posted files, is closed before the log is
        ' reopened, so the outcome is written as a separate write.
        log = New StreamWriter(LogFile, True, System.Text.Encoding.UTF8)

        If fileDate Is Nothing Then
            log.Write(vbCrLf + "0")
            log.Close()
            Return "0"
        End If
        Dim savedName As String = ""
        Try
            ' GetFileName drops any directory part of the client's file name.
            savedName = Path.GetFileName(fileDate.FileName)
            ' Only the site's upload types, and only inside ~/Uploads/ ("\" is a separator here too).
            Dim target As String = Path.GetFullPath((fileName + savedName).Replace("\"c, Path.DirectorySeparatorChar))
            ' Both the Uploads root and the target are normalised with GetFullPath before
            ' comparing. A folder of /Uploads/video with clip.mp4 passes, while clip.exe or a
            ' folder outside Uploads throws and is caught below.
            If Not target.StartsWith(Path.GetFullPath(Server.MapPath("~/Uploads/")), StringComparison.OrdinalIgnoreCase) OrElse Array.IndexOf(".gif .jpg .png .wmv .wm .wma .wav .asf .asx .3gp .mp3 .mp4 .m4v .rm .ra .rmvb .ram .mpg .mpeg .mpe .vob .mov .avi .flv".Split(" "c), Path.GetExtension(target).ToLower()) = -1 Then
                Throw New ArgumentException("folder or type not allowed: " + target)
            End If
            If Not Directory.Exists(fileName) Then
                Directory.CreateDirectory(fileName)
            End If
            fileDate.SaveAs(fileName + savedName)
        Catch ex As Exception
            ' Any failure, including the rejection above, is logged by its message and reported as
            ' '0'.
            _path = vbCrLf + ex.Message
            Try
                log.Write(_path)
                log.Close()
            Catch ex2 As Exception
            End Try
            Return "0"
        End Try

        _path = vbCrLf + fileName + savedName
        Try
            log.Write(_path)
            log.Close()
        Catch ex3 As Exception
        End Try

        Return "1"
    End Function

End Class
