Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.Hosting
Imports Zenvanex.Web

''' <summary>
''' An ASP.NET application domain for the tests of Zenvanex.Web (System.Web's ApplicationHost, as a web
''' server makes one): its root is a temp folder whose web.config is the tests' App.config and whose
''' bin is the tests' output folder.
''' </summary>
Public Class WebHost
    Inherits MarshalByRefObject

    Private Shared _Host As WebHost
    Private Shared ReadOnly _Lock As New Object

    ''' <summary>Runs the code (a lambda that captures nothing) in the application domain.</summary>
    Public Shared Sub Run(ByVal steps As Action)
        ' The lock ensures that tests running in parallel create only one host, and therefore one
        ' application domain and one temp root, for the whole process.
        SyncLock _Lock
            If _Host Is Nothing Then _Host = Create()
        End SyncLock
        ' This call is made outside the lock, so steps from concurrent tests can run in the host
        ' domain at the same time. The delegate crosses into that domain through the
        ' MarshalByRefObject proxy, which is why the lambda must not capture local state.
        _Host.Invoke(steps)
    End Sub

    Private Shared Function Create() As WebHost
        ' The GUID-named folder gives each process its own application root, so uploads left by an
        ' earlier run are never counted.
        Dim root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "zenvanex-web-" & Guid.NewGuid().ToString("N"))).FullName
        Dim bin As String = Path.GetDirectoryName(GetType(WebHost).Assembly.Location)
        ' Copying the test assembly's config as web.config lets the application domain read the
        ' same settings as the tests.
        File.Copy(Path.Combine(bin, "Zenvanex.Tests.dll.config"), Path.Combine(root, "web.config"))
        ' The bin folder is a symbolic link to the output folder rather than a copy. Waiting for
        ' ln to exit ensures the link exists before ASP.NET starts loading assemblies, including
        ' WebHost itself, from root's bin.
        Process.Start("ln", "-s """ & bin & """ """ & Path.Combine(root, "bin") & """").WaitForExit()
        ' This constructs WebHost inside the new domain under virtual path "/" and returns a proxy
        ' to it.
        Return DirectCast(ApplicationHost.CreateApplicationHost(GetType(WebHost), "/", root), WebHost)
    End Function

    Public Sub Invoke(ByVal steps As Action)
        steps()
    End Sub

    ''' <summary>
    ''' Returning Nothing gives the proxy an unlimited lease, so the shared host is not disconnected
    ''' while tests run far apart.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>
''' A request in the tests' application domain, with an optional posted body.
''' </summary>
Friend Class TestRequest
    Inherits SimpleWorkerRequest

    ''' <summary>
    ''' When _Body is Nothing the request is a plain GET, and the content type is never reported.
    ''' </summary>
    Private ReadOnly _ContentType As String
    Private ReadOnly _Body As Byte()
    Public ReadOnly Output As StringWriter

    Private Sub New(ByVal page As String, ByVal query As String, ByVal contentType As String, ByVal body As Byte(), ByVal output As StringWriter)
        MyBase.New(page, query, output)
        Me.Output = output
        _ContentType = contentType
        _Body = body
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return If(_Body Is Nothing, "GET", "POST")
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        ' Content headers are answered only for a POST. Content-Length is the byte count of the
        ' preloaded body.
        If _Body IsNot Nothing AndAlso index = HeaderContentType Then Return _ContentType
        If _Body IsNot Nothing AndAlso index = HeaderContentLength Then Return _Body.Length.ToString()
        Return MyBase.GetKnownRequestHeader(index)
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return _Body
    End Function

    ''' <summary>
    ''' Because the whole body is reported as preloaded, ASP.NET takes it from
    ''' GetPreloadedEntityBody and never reads more.
    ''' </summary>
    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return _Body IsNot Nothing
    End Function

    ''' <summary>Makes HttpContext.Current an anonymous request for page?query.</summary>
    Public Shared Function Start(ByVal page As String, ByVal query As String, Optional ByVal contentType As String = Nothing, Optional ByVal body As Byte() = Nothing) As HttpContext
        Dim context As New HttpContext(New TestRequest(page, query, contentType, body, New StringWriter()))
        HttpContext.Current = context
        ' As AuthenticateModule does for a request without a sign-in cookie.
        context.User = New Site.User
        Return context
    End Function

    '''<summary>What the handler wrote to the response.</summary>
    Public Shared Function Answer(ByVal context As HttpContext) As String
        context.Response.Flush()
        ' Flush moves the buffered response into the StringWriter first. The cast only works for
        ' contexts built by Start.
        Return DirectCast(DirectCast(context, IServiceProvider).GetService(GetType(HttpWorkerRequest)), TestRequest).Output.ToString()
    End Function

End Class

Public Class WebTests

    <Fact>
    Public Sub QueryValueIsStrippedOfQuotesAndTags()
        WebHost.Run(
            Sub()
                ' The encoded value contains ', ;, ", <, > and CRLF, and every one of them must be
                ' removed, leaving "abcd1fg". A key with an empty value and a key that is absent
                ' both give "".
                TestRequest.Start("a.aspx", "name=" & HttpUtility.UrlEncode("a'b;c""d<1>f" & vbCrLf & "g") & "&empty=")
                Assert.Equal("abcd1fg", Common.q("name"))
                Assert.Equal("", Common.q("empty"))
                Assert.Equal("", Common.q("missing"))
            End Sub)
    End Sub

    <Fact>
    Public Sub UploaderSavesOnlyImagesIntoTheUsersFolder()
        WebHost.Run(
            Sub()
                Dim root As String = HttpRuntime.AppDomainAppPath
                Dim boundary As String = "----zenvanex"
                Dim body As New StringBuilder
                ' The form field names come from the name lengths (file5, file5, file13, file1).
                ' Only the .jpg and the .PNG, with its directory prefix, are expected to be saved.
                For Each name As String In New String() {"a.jpg", "b.exe", "C:\pics\c.PNG", "d"}
                    body.Append("--" & boundary & vbCrLf)
                    body.Append("Content-Disposition: form-data; name=""file" & name.Length & """; filename=""" & name & """" & vbCrLf)
                    body.Append("Content-Type: application/octet-stream" & vbCrLf & vbCrLf & "data" & vbCrLf)
                Next
                body.Append("--" & boundary & "--" & vbCrLf)
                Dim context As HttpContext = TestRequest.Start("Uploader.axd", "uploadId=1&t=images", "multipart/form-data; boundary=" & boundary, Encoding.ASCII.GetBytes(body.ToString()))
                Dim user As New Site.User
                user.Name = "tester"
                user.Expiration = Date.Now.AddHours(1)
                ' This replaces the anonymous user from Start with a named user whose sign-in has
                ' not expired, which gives the upload its "tester" folder.
                context.User = user

                Dim handler As New Uploads.UploaderHandler
                handler.ProcessRequest(context)

                ' The assertions expect the saved .PNG file to keep its upper-case extension.
                Dim saved As String() = Directory.GetFiles(Path.Combine(root, "Uploads/tester/images"))
                Assert.Equal(2, saved.Length)
                Assert.Equal(1, saved.Count(Function(f) f.EndsWith(".jpg")))
                Assert.Equal(1, saved.Count(Function(f) f.EndsWith(".PNG")))
                Assert.Contains("<script type=""text/javascript"">alert('上传成功');", TestRequest.Answer(context))
            End Sub)
    End Sub

End Class
