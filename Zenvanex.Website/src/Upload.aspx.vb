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

    Protected Overrides Function GetResponseString() As String
        Dim fileDate As HttpPostedFile = Request.Files("FileData")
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

        log = New StreamWriter(LogFile, True, System.Text.Encoding.UTF8)

        If fileDate Is Nothing Then
            log.Write(vbCrLf + "0")
            log.Close()
            Return "0"
        End If
        Dim savedName As String = ""
        Try
            savedName = Path.GetFileName(fileDate.FileName)
            If Not Directory.Exists(fileName) Then
                Directory.CreateDirectory(fileName)
            End If
            fileDate.SaveAs(fileName + savedName)
        Catch ex As Exception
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
