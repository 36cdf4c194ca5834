Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.Hosting
Imports Zenvanex.Web

''' <summary>
''' A request of Zenvanex.Web without a web server: the application root is a temp folder.
''' </summary>
Friend Class TestRequest
    Inherits SimpleWorkerRequest

    Private ReadOnly _ContentType As String
    Private ReadOnly _Body As Byte()

    Private ReadOnly _Root As String
    Public ReadOnly Output As StringWriter

    Public Sub New(ByVal root As String, ByVal page As String, ByVal query As String, Optional ByVal contentType As String = Nothing, Optional ByVal body As Byte() = Nothing)
        Me.New(root, page, query, contentType, body, New StringWriter())
    End Sub

    Private Sub New(ByVal root As String, ByVal page As String, ByVal query As String, ByVal contentType As String, ByVal body As Byte(), ByVal output As StringWriter)
        MyBase.New("/", root, page, query, output)
        Me.Output = output
        _Root = root
        _ContentType = contentType
        _Body = body
    End Sub

    Public Overrides Function MapPath(ByVal virtualPath As String) As String
        Return Path.Combine(_Root, virtualPath.TrimStart("/"c))
    End Function

    Public Overrides Function GetHttpVerbName() As String
        Return If(_Body Is Nothing, "GET", "POST")
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        If _Body IsNot Nothing AndAlso index = HeaderContentType Then Return _ContentType
        If _Body IsNot Nothing AndAlso index = HeaderContentLength Then Return _Body.Length.ToString()
        Return MyBase.GetKnownRequestHeader(index)
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return _Body
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return _Body IsNot Nothing
    End Function

    ''' <summary>Makes HttpContext.Current a request for page?query under root.</summary>
    Public Shared Function Start(ByVal root As String, ByVal page As String, ByVal query As String, Optional ByVal contentType As String = Nothing, Optional ByVal body As Byte() = Nothing) As HttpContext
        ' Mono's MapPath reads the application's paths from the AppDomain.
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        AppDomain.CurrentDomain.SetData(".appPath", root)
        Dim context As New HttpContext(New TestRequest(root, page, query, contentType, body))
        HttpContext.Current = context
        Return context
    End Function

    '''<summary>What the handler wrote to the response.</summary>
    Public Shared Function Answer(ByVal context As HttpContext) As String
        context.Response.Flush()
        Return DirectCast(DirectCast(context, IServiceProvider).GetService(GetType(HttpWorkerRequest)), TestRequest).Output.ToString()
    End Function

    Public Shared Function NewRoot() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "zenvanex-web-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Return root
    End Function
End Class

Public Class WebTests

    <Fact>
    Public Sub QueryValueIsStrippedOfQuotesAndTags()
        TestRequest.Start(TestRequest.NewRoot(), "a.aspx", "name=" & HttpUtility.UrlEncode("a'b;c""d<1>f" & vbCrLf & "g") & "&empty=")
        Assert.Equal("abcd1fg", Common.q("name"))
        Assert.Equal("", Common.q("empty"))
        Assert.Equal("", Common.q("missing"))
    End Sub

    <Fact>
    Public Sub UrlRewriteMatchesWholeHostThenPath()
        Dim root As String = TestRequest.NewRoot()
        Directory.CreateDirectory(Path.Combine(root, "App_Data/Config/System"))
        File.WriteAllText(Path.Combine(root, "App_Data/Config/System/UrlRewrite.config"),
            "<urlrewrite>" &
            "<add name=""player"" domain=""www\.site\.com"" directory="""" path=""/play"" pattern=""^/play/(\d+)\.html$"" page=""/Player.aspx"" querystring=""id=$1"" />" &
            "<add name=""any"" domain=""site\.com"" directory="""" path=""/"" pattern="".*"" page=""/Default.aspx"" querystring="""" />" &
            "<add name=""broken"" domain="".*"" path=""/"" pattern="".*"" page=""/x.aspx"" querystring="""" />" &
            "</urlrewrite>")
        TestRequest.Start(root, "a.aspx", "")
        Dim rules As UrlRewriteCollection = UrlRewriteCollection.GetInstance()
        Dim m As Match = Nothing

        Dim hit As UrlRewrite = rules.GetItem("WWW.Site.com", "/Play/12.html", m)
        Assert.Equal("player", hit.Name)
        Assert.Equal("12", m.Groups(1).Value)
        ' The domain pattern must match the whole host: "site.com" inside "www.site.com" is no match,
        ' and the rule without a directory attribute is not loaded.
        Assert.Null(rules.GetItem("www.site.com", "/other.html", m))
        Assert.Equal("any", rules.GetItem("site.com", "/other.html", m).Name)
    End Sub

    <Fact>
    Public Sub UploaderSavesOnlyImagesIntoTheUsersFolder()
        Dim root As String = TestRequest.NewRoot()
        Dim boundary As String = "----zenvanex"
        Dim body As New StringBuilder
        For Each name As String In New String() {"a.jpg", "b.exe", "C:\pics\c.PNG", "d"}
            body.Append("--" & boundary & vbCrLf)
            body.Append("Content-Disposition: form-data; name=""file" & name.Length & """; filename=""" & name & """" & vbCrLf)
            body.Append("Content-Type: application/octet-stream" & vbCrLf & vbCrLf & "data" & vbCrLf)
        Next
        body.Append("--" & boundary & "--" & vbCrLf)
        Dim context As HttpContext = TestRequest.Start(root, "Uploader.axd", "uploadId=1&t=images", "multipart/form-data; boundary=" & boundary, Encoding.ASCII.GetBytes(body.ToString()))
        Dim user As New Site.User
        user.Name = "tester"
        user.Expiration = Date.Now.AddHours(1)
        context.User = user

        Dim handler As New Uploads.UploaderHandler
        handler.ProcessRequest(context)

        Dim saved As String() = Directory.GetFiles(Path.Combine(root, "Uploads/tester/images"))
        Assert.Equal(2, saved.Length)
        Assert.Equal(1, saved.Count(Function(f) f.EndsWith(".jpg")))
        Assert.Equal(1, saved.Count(Function(f) f.EndsWith(".PNG")))
        Assert.Contains("<script type=""text/javascript"">alert('上传成功');", TestRequest.Answer(context))
    End Sub

End Class
