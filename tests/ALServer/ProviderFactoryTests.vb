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
        ' Binding port 0 lets the OS pick a free port, which is released again so the service host
        ' can listen on it.
        free.Start()
        Dim address = "http://127.0.0.1:" & CType(free.LocalEndpoint, Net.IPEndPoint).Port & "/AL_Server"
        free.Stop()
        ' The settings object is reached through reflection and indexed late-bound by setting
        ' name.
        Dim settings As Object = Type.GetType("JALREVIA.My.MySettings, JALREVIA").GetProperty("Default").GetValue(Nothing)
        settings("ServerAddress") = address
        ' Reading ProviderFactory.Proxy here fails the fixture early if the proxy does not target
        ' the new address.
        Assert.Equal(address, CType(ProviderFactory.Proxy, IClientChannel).RemoteAddress.Uri.ToString())
        ' The service's connection string comes from the AL_Server assembly's own config file,
        ' opened by that assembly's location.
        Dim config = System.Configuration.ConfigurationManager.OpenExeConfiguration(GetType(AL_Server.ServiceWCF).Assembly.Location)
        AL_Server.ServiceWCF.ConnectionString = config.ConnectionStrings.ConnectionStrings("LocalSqlServer").ConnectionString
        ' The host is kept so that Dispose can close it after all tests in the class.
        Host = AL_Server.Program.Start(address)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
    End Sub
End Class

Public Class ProviderFactoryTests
    Implements IClassFixture(Of ALServerHost)

    ''' <summary>
    ''' xunit builds the fixture before each test instance, so P is read after the address has been
    ''' set.
    ''' </summary>
    Private ReadOnly P As IServiceWCF = ProviderFactory.Proxy

    ''' <summary>
    ''' MID and Param are fixed to "m" and "p" so that the CacheGetXML and CacheDelXML calls below
    ''' use the same keys.
    ''' </summary>
    Private Shared Function Xml(web As String, rule As String, data As String, content As String) As CacheXML
        Return New CacheXML With {.WebSiteID = web, .RuleName = rule, .DataName = data, .MID = "m", .Param = "p", .Content = content}
    End Function

    <Fact>
    Public Sub ExecRunsTheSqlOnTheSqlStandIn()
        Dim table = P.ExecDataTable("", "SELECT ID, Name FROM DT_Media_Ads", 0)
        Assert.NotEmpty(table.TableName)
        Assert.True(table.Rows.Count > 0)
        Assert.Equal(CStr(table.Rows.Count), P.ExecScalar("", "SELECT COUNT(*) FROM DT_Media_Ads"))
        ' Setting a column to itself touches every row, so the affected count equals the row
        ' count.
        Assert.Equal(table.Rows.Count, P.ExecNonQuery("", "UPDATE DT_Media_Ads SET ShowTime = ShowTime"))
        ' The last argument 1 picks the second result set, so the first column is Name.
        Dim second = P.ExecDataTable("", "SELECT COUNT(*) AS N FROM DT_Media_Ads; SELECT Name FROM DT_Media_Ads", 1)
        Assert.Equal("Name", second.Columns(0).ColumnName)
        Assert.Equal(table.Rows(0)("Name"), second.Rows(0)("Name"))
        Assert.Throws(Of FaultException(Of ExceptionDetail))(Function() P.ExecScalar("", "SELECT Nothing FROM DT_Missing"))
    End Sub

    <Fact>
    Public Sub CacheSaveXMLOverwritesOnlyWithIsReplace()
        Assert.Equal(1, P.CacheSaveXML("", Xml("save", "r", "d", "one"), False))
        Dim first = P.CacheGetXML("", "save", "r", "d", "m", "p")
        ' Without isReplace, saving to existing keys returns 0 and keeps the old content.
        Assert.Equal(0, P.CacheSaveXML("", Xml("save", "r", "d", "two"), False))
        Assert.Equal("one", P.CacheGetXML("", "save", "r", "d", "m", "p").Content)
        Assert.Equal(1, P.CacheSaveXML("", Xml("save", "r", "d", "three"), True))
        Dim saved = P.CacheGetXML("", "save", "r", "d", "m", "p")
        Assert.Equal("three", saved.Content)
        ' A replacing save keeps CreateDate and does not move ModDate backwards.
        Assert.Equal(first.CreateDate, saved.CreateDate)
        Assert.True(saved.ModDate >= first.ModDate AndAlso first.CreateDate > Date.MinValue)
        ' A delete succeeds once. After that, deleting again returns False and reading gives
        ' Nothing.
        Assert.True(P.CacheDelXML("", "save", "r", "d", "m", "p"))
        Assert.False(P.CacheDelXML("", "save", "r", "d", "m", "p"))
        Assert.Null(P.CacheGetXML("", "save", "r", "d", "m", "p"))
    End Sub

End Class
