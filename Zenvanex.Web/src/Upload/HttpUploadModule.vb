Imports System.Web
Imports System.Collections.ObjectModel

Namespace Upload

    ''' <summary>
    ''' 上传模块：收集 multipart 请求中的上传文件
    ''' </summary>
    Public NotInheritable Class HttpUploadModule
        Implements IHttpModule

        Private Const ItemKey As String = "Zenvanex.Web.Upload.HttpUploadModule"

        Public Sub Init(ByVal context As HttpApplication) Implements IHttpModule.Init
            AddHandler context.PostAuthenticateRequest, AddressOf OnPostAuthenticateRequest
        End Sub

        Public Sub Dispose() Implements IHttpModule.Dispose
        End Sub

        Private Sub OnPostAuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
            Dim context As HttpContext = DirectCast(sender, HttpApplication).Context
            If context.Request.ContentType IsNot Nothing AndAlso context.Request.ContentType.StartsWith("multipart/form-data", StringComparison.OrdinalIgnoreCase) Then
                context.Items(ItemKey) = Collect(context.Request.Files)
            End If
        End Sub

        Private Shared Function Collect(ByVal files As HttpFileCollection) As UploadedFileCollection
            Dim uploads As New UploadedFileCollection
            For i As Integer = 0 To files.Count - 1
                If Not ZenvaNex.String.IsNullOrEmpty(files(i).FileName) Then
                    uploads.Add(New UploadedFile(files(i)))
                End If
            Next
            If uploads.Count = 0 Then Return Nothing
            Return uploads
        End Function

        ''' <summary>
        ''' 当前请求上传的文件，没有上传文件时返回 Nothing
        ''' </summary>
        Public Shared Function GetUploadedFiles() As UploadedFileCollection
            Dim context As HttpContext = HttpContext.Current
            If context.Items.Contains(ItemKey) Then
                Return DirectCast(context.Items(ItemKey), UploadedFileCollection)
            End If
            Return Collect(context.Request.Files)
        End Function

    End Class

    ''' <summary>
    ''' 上传文件集合
    ''' </summary>
    Public NotInheritable Class UploadedFileCollection
        Inherits Collection(Of UploadedFile)
    End Class

    ''' <summary>
    ''' 上传的文件
    ''' </summary>
    Public NotInheritable Class UploadedFile

        Private ReadOnly _File As HttpPostedFile

        Public Sub New(ByVal file As HttpPostedFile)
            Me._File = file
        End Sub

        ''' <summary>
        ''' 客户端文件名(不含路径)
        ''' </summary>
        Public ReadOnly Property ClientName() As String
            Get
                Return System.IO.Path.GetFileName(Me._File.FileName.Replace("\"c, "/"c))
            End Get
        End Property

        ''' <summary>
        ''' 保存到指定路径
        ''' </summary>
        Public Sub SaveAs(ByVal path As String)
            Me._File.SaveAs(path)
        End Sub

    End Class

End Namespace
