Imports System.ServiceModel
Imports JALREVIA
Imports JALREVIA.ALServer

''' <summary>Hosts the AL_Server stand-in in the test process at the address JALREVIA's setting names.</summary>
Public Class ALServerHost
    Implements IDisposable

    Private ReadOnly Host As ServiceHost

    Public Sub New()
        ' Mono reads application settings from the entry program's config (xunit's), so the test
        ' points JALREVIA's ServerAddress setting at a free port here before ProviderFactory is built.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim address = "http://127.0.0.1:" & CType(free.LocalEndpoint, Net.IPEndPoint).Port & "/AL_Server"
        free.Stop()
        Dim settings As Object = Type.GetType("JALREVIA.My.MySettings, JALREVIA").GetProperty("Default").GetValue(Nothing)
        settings("ServerAddress") = address
        Assert.Equal(address, CType(ProviderFactory.Proxy, IClientChannel).RemoteAddress.Uri.ToString())
        Dim config = System.Configuration.ConfigurationManager.OpenExeConfiguration(GetType(AL_Server.ServiceWCF).Assembly.Location)
        AL_Server.ServiceWCF.ConnectionString = config.ConnectionStrings.ConnectionStrings("LocalSqlServer").ConnectionString
        Host = AL_Server.Program.Start(address)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
    End Sub
End Class

Public Class ProviderFactoryTests
    Implements IClassFixture(Of ALServerHost)

    Private ReadOnly P As IServiceWCF = ProviderFactory.Proxy

    Private Shared Function Xml(web As String, rule As String, data As String, content As String) As CacheXML
        Return New CacheXML With {.WebSiteID = web, .RuleName = rule, .DataName = data, .MID = "m", .Param = "p", .Content = content}
    End Function

    <Fact>
    Public Sub ExecRunsTheSqlOnTheSqlStandIn()
        Dim table = P.ExecDataTable("", "SELECT ID, Name FROM DT_Media_Ads", 0)
        Assert.NotEmpty(table.TableName)
        Assert.True(table.Rows.Count > 0)
        Assert.Equal(CStr(table.Rows.Count), P.ExecScalar("", "SELECT COUNT(*) FROM DT_Media_Ads"))
        Assert.Equal(table.Rows.Count, P.ExecNonQuery("", "UPDATE DT_Media_Ads SET ShowTime = ShowTime"))
        Dim second = P.ExecDataTable("", "SELECT COUNT(*) AS N FROM DT_Media_Ads; SELECT Name FROM DT_Media_Ads", 1)
        Assert.Equal("Name", second.Columns(0).ColumnName)
        Assert.Equal(table.Rows(0)("Name"), second.Rows(0)("Name"))
        Assert.Throws(Of FaultException(Of ExceptionDetail))(Function() P.ExecScalar("", "SELECT Nothing FROM DT_Missing"))
    End Sub

    <Fact>
    Public Sub CacheSaveXMLOverwritesOnlyWithIsReplace()
        Assert.Equal(1, P.CacheSaveXML("", Xml("save", "r", "d", "one"), False))
        Dim first = P.CacheGetXML("", "save", "r", "d", "m", "p")
        Assert.Equal(0, P.CacheSaveXML("", Xml("save", "r", "d", "two"), False))
        Assert.Equal("one", P.CacheGetXML("", "save", "r", "d", "m", "p").Content)
        Assert.Equal(1, P.CacheSaveXML("", Xml("save", "r", "d", "three"), True))
        Dim saved = P.CacheGetXML("", "save", "r", "d", "m", "p")
        Assert.Equal("three", saved.Content)
        Assert.Equal(first.CreateDate, saved.CreateDate)
        Assert.True(saved.ModDate >= first.ModDate AndAlso first.CreateDate > Date.MinValue)
        Assert.True(P.CacheDelXML("", "save", "r", "d", "m", "p"))
        Assert.False(P.CacheDelXML("", "save", "r", "d", "m", "p"))
        Assert.Null(P.CacheGetXML("", "save", "r", "d", "m", "p"))
    End Sub

    <Fact>
    Public Sub CacheGetXMLsFiltersOrdersAndLeavesContentOut()
        P.CacheSaveXML("", Xml("list", "a", "d1", "1"), True)
        P.CacheSaveXML("", Xml("list", "a", "d2", "2"), True)
        P.CacheSaveXML("", Xml("list", "b", "d1", "3"), True)
        P.CacheSaveXML("", Xml("other", "a", "d1", "4"), True)
        Threading.Thread.Sleep(20)
        P.CacheSaveXML("", Xml("list", "a", "d1", "5"), True)
        Dim empty = P.CacheGetXMLs("", "list", "a", "", True, "", "", 0)
        Assert.Equal({"d1", "d2"}, empty.Select(Function(x) x.DataName))
        Assert.All(empty, Sub(x) Assert.True(x.Content Is Nothing AndAlso x.IsEmpty))
        Dim newest = P.CacheGetXMLs("", "list", "", "", False, "p", "m", 1)
        Assert.Equal({"5", "3", "2"}, newest.Select(Function(x) x.Content))
        Assert.False(newest(0).IsEmpty)
        Assert.Equal(2, P.CacheGetXMLs("", "", "a", "d1", False, "", "", 0).Length)
    End Sub

    <Fact>
    Public Sub RulesAreKeptPerWebSiteAndKind()
        Dim rule = Function(content As String) New CacheRule With {.WebSiteID = "rules", .RuleName = "index", .Url = "/", .RotateTimes = 5, .Content = content}
        Assert.Equal(1, P.RuleSaveXML("", rule("web"), False, True))
        Assert.Equal(1, P.RuleSaveXML("", rule("data"), False, False))
        Assert.Equal(0, P.RuleSaveXML("", rule("again"), False, True))
        Dim web = P.RuleGetXml("", "rules", "index", True)
        Assert.Equal({"web", "/", "5"}, {web.Content, web.Url, CStr(web.RotateTimes)})
        Assert.True(web.IsWebRule)
        Dim listed = Assert.Single(P.RuleGetXmls("", "rules", True, False))
        Assert.True(listed.Content Is Nothing AndAlso listed.IsEmpty AndAlso Not listed.IsWebRule)
        Assert.Equal(1, P.RulesClear("", "rules", True))
        Assert.Null(P.RuleGetXml("", "rules", "index", True))
        Assert.Equal("data", P.RuleGetXml("", "rules", "index", False).Content)
    End Sub

    <Fact>
    Public Sub TemplatesSaveReadAndClear()
        Dim template = Function(name As String, content As String) New CacheTemplate With {.WebSiteID = "templates", .TemplateName = name, .Content = content}
        Assert.Equal(1, P.TemplateSaveXML("", template("index", "<a/>"), False))
        Assert.Equal(1, P.TemplateSaveXML("", template("list", "<b/>"), False))
        Assert.Equal(0, P.TemplateSaveXML("", template("index", "<c/>"), False))
        Assert.Equal(1, P.TemplateSaveXML("", template("list", "<d/>"), True))
        Assert.Equal("<d/>", P.TemplateGetXml("", "templates", "list").Content)
        Dim listed = P.TemplateGetXmls("", "templates", True)
        Assert.Equal({"index", "list"}, listed.Select(Function(t) t.TemplateName).OrderBy(Function(n) n))
        Assert.All(listed, Sub(t) Assert.True(t.Content Is Nothing AndAlso t.IsEmpty))
        Assert.Equal("<a/>", P.TemplateGetXmls("", "templates", False).First(Function(t) t.TemplateName = "index").Content)
        Assert.Equal(2, P.TemplatesClear("", "templates"))
        Assert.Equal(0, P.TemplatesClear("", "templates"))
    End Sub

End Class
