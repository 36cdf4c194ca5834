Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' A browser of the running site for tests/Site, Backoffice and Member: test.sh starts the site on
''' 127.0.0.1:8080 (SITE_PORT moves it); its database is tests/App.config's LocalSqlServer.
''' </summary>
Public Class SiteClient
    Public Shared ReadOnly Site As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("SITE_PORT"), "8080")
    Public ReadOnly Cookies As New CookieContainer
    ''' <summary>The Location header of the last Send: redirects are not followed.</summary>
    Public Location As String

    ''' <summary>GET, or POST of a form (or of a body); an error status answers too.</summary>
    Public Function Open(ByVal url As String, Optional ByVal form As String = Nothing, Optional ByVal contentType As String = "application/x-www-form-urlencoded", Optional ByVal body As Byte() = Nothing) As HttpWebResponse
        Dim req = DirectCast(WebRequest.Create(If(url.StartsWith("http"), url, Site & url)), HttpWebRequest)
        req.CookieContainer = Cookies : req.AllowAutoRedirect = False : req.Timeout = 180000
        If form IsNot Nothing Then body = Encoding.UTF8.GetBytes(form)
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = contentType
            Using s = req.GetRequestStream() : s.Write(body, 0, body.Length) : End Using
        End If
        Try
            Return DirectCast(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            Return DirectCast(ex.Response, HttpWebResponse)
        End Try
    End Function

    ''' <summary>The answer's text, as Open asks for it.</summary>
    Public Function Send(ByVal url As String, Optional ByVal form As String = Nothing, Optional ByVal contentType As String = "application/x-www-form-urlencoded", Optional ByVal body As Byte() = Nothing) As String
        Using res = Open(url, form, contentType, body), r As New StreamReader(res.GetResponseStream(), Encoding.UTF8)
            Location = res.Headers("Location")
            Return r.ReadToEnd()
        End Using
    End Function

    ''' <summary>Opens the page, then posts its form: its hidden fields and the given name=value fields.</summary>
    Public Function PostBack(ByVal url As String, ParamArray fields As String()) As String
        Dim given = fields.Select(Function(f) f.Substring(0, f.IndexOf("="c))).ToList()
        Dim body As New List(Of String)
        For Each m As Match In Regex.Matches(Send(url), "<input type=""hidden"" name=""(__[A-Z]+)"" id=""[^""]*"" value=""([^""]*)""")
            If Not given.Contains(m.Groups(1).Value) Then body.Add(m.Groups(1).Value & "=" & Uri.EscapeDataString(WebUtility.HtmlDecode(m.Groups(2).Value)))
        Next
        For Each f In fields
            Dim i = f.IndexOf("="c)
            body.Add(Uri.EscapeDataString(f.Substring(0, i)) & "=" & Uri.EscapeDataString(f.Substring(i + 1)))
        Next
        Return Send(url, String.Join("&", body))
    End Function

    ''' <summary>Calls a page's AjaxMethod as its client proxy does; answers the JSON.</summary>
    Public Function Ajax(ByVal page As String, ByVal method As String, ByVal argsJson As String) As String
        Return Send("/ajax/Zenvanex.Website." & page & ",Zenvanex.Website.ashx", "_method=" & method & "&_args=" & Uri.EscapeDataString(argsJson))
    End Function

    ''' <summary>name, value, name, value... as a form body.</summary>
    Public Shared Function Form(ParamArray pairs As String()) As String
        Return String.Join("&", Enumerable.Range(0, pairs.Length \ 2).Select(Function(i) pairs(2 * i) & "=" & Uri.EscapeDataString(pairs(2 * i + 1))))
    End Function

    ''' <summary>A scalar query on the site's database, with @p0, @p1... as parameters.</summary>
    Public Shared Function Sql(ByVal text As String, ParamArray values As Object()) As Object
        Using c As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("LocalSqlServer").ConnectionString), cmd As New SqlCommand(text, c)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function
End Class
