Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports Zenvanex.Output.Items

Namespace Publish
    ''' <summary>
    ''' Runs 009's Cache_New inside an ASP.NET application domain whose root is a copy of the site's
    ''' publishing files (templates, CachableConfigs.config) with this test's assemblies in bin.
    ''' </summary>
    Public Class PublishHost
        Inherits MarshalByRefObject

        ''' <summary>
        ''' Sets HttpContext.Current to a new context for that page, with an empty query and a
        ''' StringWriter that receives any output, before running the job. The Finally clears it
        ''' again so a failing job leaves no context behind for the next call. All of PublishHost's
        ''' methods go through here, and the type parameter lets each one return its own result
        ''' type.
        ''' </summary>
        Private Shared Function InRequest(Of T)(ByVal job As Func(Of T)) As T
            ' CacheHtml.aspx's request: Handle_New adds its folder to the template loader paths.
            HttpContext.Current = New HttpContext(New SimpleWorkerRequest("Management/CacheHtml.aspx", "", New StringWriter))
            Try
                Return job()
            Finally
                HttpContext.Current = Nothing
            End Try
        End Function

        ''' <summary>
        ''' All eight builders run in one request, and the array keeps their call order.
        ''' PathBuildersFollowCachableConfigs compares it element by element, so adding or
        ''' reordering a call here means changing that expected array in step. The empty channel ID
        ''' in the third call is expected to give an empty string.
        ''' </summary>
        Public Function Paths() As String()
            Return InRequest(Function() New String() {
                Cache_New.GetChannelPath("7"), Cache_New.GetChannelPath("7", True, 0, 3), Cache_New.GetChannelPath(""),
                Cache_New.GetAlbumPath("a1", True, 0, 2), Cache_New.GetAllVediosPath(0, True, 5),
                Cache_New.GetChannelsPath(), Cache_New.GetAlbumsPath(True), Cache_New.getChanListPinotPath("7", True)})
        End Function

        ''' <summary>Publishes as CacheHtml's buttons do: the page type, with ID set first when given.</summary>
        Public Function Publish(ByVal type As TemplateType, ByVal id As String) As Boolean
            ' A new Cache_New is made for each call, so an ID set for one publish never carries
            ' into the next. Index and Link pass Nothing as the ID. The Boolean from
            ' CacheHtmlSingle is what the tests assert True or False on.
            Return InRequest(Function()
                                 Dim cache As New Cache_New
                                 cache.ID = id
                                 Return cache.CacheHtmlSingle(type)
                             End Function)
        End Function

        ''' <summary>Publishes as CacheHtml's date buttons do.</summary>
        Public Function PublishByDate(ByVal type As TemplateType, ByVal start As Date, ByVal [end] As Date) As Boolean
            ' StartDate and EndDate must both be set before CacheHtmlMultiple runs with
            ' CacheType.ByDate. The user test passes 2001-02-03 and 2001-02-04, which take in both
            ' of its users' creation times.
            Return InRequest(Function()
                                 Dim cache As New Cache_New
                                 cache.StartDate = start
                                 cache.EndDate = [end]
                                 Return cache.CacheHtmlMultiple(type, CacheType.ByDate)
                             End Function)
        End Function

        ''' <summary>
        ''' The result is site-relative with a leading slash. The test trims that slash before
        ''' combining it with _site, because Path.Combine would drop _site if its second argument
        ''' were rooted.
        ''' </summary>
        Public Function PlayerPath(ByVal id As String) As String
            Return InRequest(Function() Cache_New.GetPagePath(id))
        End Function
    End Class

    ''' <summary>
    ''' _site and _host are Shared, so every test in this class writes into and reads from the one
    ''' site folder built by the first Host call.
    ''' </summary>
    Public Class PublishTests
        ''' <summary>
        ''' Read from the test project's App.config. Host writes the same string into the site's
        ''' web.config, so the rows inserted here are the rows the hosted site publishes from.
        ''' </summary>
        Friend Shared ReadOnly Conn As String = System.Configuration.ConfigurationManager.ConnectionStrings("LocalSqlServer").ConnectionString
        Private Shared _site As String
        Private Shared _host As PublishHost

        ''' <summary>A site folder with the repo's publishing files and a web.config for the test.</summary>
        Private Shared Function Host() As PublishHost
            ' After the first call the existing app domain is reused, and the folder is not
            ' rebuilt.
            If _host IsNot Nothing Then Return _host
            ' Walks up from the test output folder until it finds one holding the solution file.
            ' TrimEnd is needed because BaseDirectory ends in a separator: GetDirectoryName of
            ' "C:\r\tests\bin\" would give "C:\r\tests\bin" again, while the trimmed
            ' "C:\r\tests\bin" gives "C:\r\tests".
            Dim repo = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(repo, "Zenvanex.sln"))
                repo = Path.GetDirectoryName(repo.TrimEnd(Path.DirectorySeparatorChar))
            End While
            Dim src = Path.Combine(repo, "Zenvanex.Website", "src")
            ' Deleting an earlier publish-site first means the html files the tests read can only
            ' have been written by this run.
            _site = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "publish-site")
            If Directory.Exists(_site) Then Directory.Delete(_site, True)
            ' CreateApplicationHost loads PublishHost from the new site's bin, so every DLL in the
            ' test output is copied there, including this test assembly.
            Directory.CreateDirectory(Path.Combine(_site, "bin"))
            Directory.CreateDirectory(Path.Combine(_site, "template"))
            Directory.CreateDirectory(Path.Combine(_site, "App_Data", "Config", "System"))
            For Each f In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
                File.Copy(f, Path.Combine(_site, "bin", Path.GetFileName(f)))
            Next
            For Each f In Directory.GetFiles(Path.Combine(src, "template"))
                File.Copy(f, Path.Combine(_site, "template", Path.GetFileName(f)))
            Next
            ' Only CachableConfigs.config is copied into App_Data/Config/System. It fixes the path
            ' patterns that PathBuildersFollowCachableConfigs checks.
            File.Copy(Path.Combine(src, "App_Data", "Config", "System", "CachableConfigs.config"), Path.Combine(_site, "App_Data", "Config", "System", "CachableConfigs.config"))
            ' The clear element drops any inherited LocalSqlServer entry before adding Conn, so
            ' the site domain cannot pick up a machine-level database.
            File.WriteAllText(Path.Combine(_site, "web.config"),
                "<configuration><appSettings><add key=""Name"" value=""Zenvanex""/><add key=""Debug"" value=""false""/><add key=""CacheModel"" value=""standard""/><add key=""DataType"" value=""SqlServer""/></appSettings>" &
                "<connectionStrings><clear/><add name=""LocalSqlServer"" connectionString=""" & Conn & """/></connectionStrings></configuration>")
            ' Creates a new ASP.NET app domain rooted at _site with virtual path "/". Since
            ' PublishHost inherits MarshalByRefObject, the value returned is a proxy, and every
            ' call on it runs in that domain.
            _host = CType(ApplicationHost.CreateApplicationHost(GetType(PublishHost), "/", _site), PublishHost)
            Return _host
        End Function

        Private Shared Function Sql(ByVal con As SqlClient.SqlConnection, ByVal text As String, ByVal ParamArray values() As Object) As Object
            Using cmd As New SqlClient.SqlCommand(text, con)
                For i = 0 To values.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(values(i), values(i + 1))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>CacheHtml's jobs on the SQL stand-in: the home page, a channel's list and a player page.</summary>
        <Fact>
        Public Sub PublishesHomeChannelListAndPlayerPages()
            ' Eight hex characters of a new GUID make the names unique to this run, so Contains
            ' cannot match rows or pages left by an earlier run.
            Dim mark = Guid.NewGuid.ToString("N").Substring(0, 8)
            Dim channelId = Guid.NewGuid, channelName = "channel-" & mark, mediaName = "media-" & mark
            Dim mediaId As String
            Using con As New SqlClient.SqlConnection(Conn)
                con.Open()
                Sql(con, "INSERT INTO DT_Media_Channels (ID, Name, IsBest, ShowHome, LastUpdate) VALUES (@c, @n, 1, 1, @d)", "@c", channelId, "@n", channelName, "@d", Date.Now)
                ' The media row is approved and converted, belongs to the new channel, has no
                ' album (Guid.Empty) and uses its name as its tag.
                Sql(con, "INSERT INTO DT_Media_List (ID2, ChannelID, AlbumID, Name, UserName, Tag, IsApproved, IsConverted, UploadDate) VALUES (@m, @c, @a, @n, 'admin', @n, 1, 1, @d)",
                    "@m", Guid.NewGuid, "@c", channelId, "@a", Guid.Empty, "@n", mediaName, "@d", Date.Now)
                ' The ID is generated by the database, so it is read back by the unique name and
                ' turned into the string that Publish takes.
                mediaId = Sql(con, "SELECT ID FROM DT_Media_List WHERE Name = @n", "@n", mediaName).ToString
            End Using
            ' The host is only asked for once the Using has closed the connection, after the
            ' inserts have run.
            Dim h = Host()
            Assert.True(h.Publish(TemplateType.Index, Nothing))
            Assert.Contains(mediaName, File.ReadAllText(Path.Combine(_site, "html", "default.htm")))
            Assert.True(h.Publish(TemplateType.VedioList, channelId.ToString))
            ' The file name follows the list pattern that GetChannelPath gives, as in
            ' "List_7_0_1.htm", here with the channel GUID and page 1.
            Dim list = File.ReadAllText(Path.Combine(_site, "html", "list", "List_" & channelId.ToString & "_0_1.htm"))
            Assert.Contains(channelName & "频道", list)
            Assert.Contains(mediaName, list)
            Assert.True(h.Publish(TemplateType.VedioPlayer, mediaId))
            ' The player file's location comes from the host's own path builder rather than a
            ' written-out path.
            Dim player = File.ReadAllText(Path.Combine(_site, h.PlayerPath(mediaId).TrimStart("/"c)))
            Assert.Contains("<h1>" & mediaName & "</h1>", player)
            Assert.Contains(channelName, player)
            ' The player page must contain no '$' character anywhere.
            Assert.DoesNotContain("$", player)
            ' A page of the AllOtherSystem button, through the generic branch.
            Assert.True(h.Publish(TemplateType.Link, Nothing))
            Assert.Contains("<h1>友情链接</h1>", File.ReadAllText(Path.Combine(_site, "html", "link.htm")))
        End Sub

        <Fact>
        Public Sub MissingVideoIsNotPublished()
            ' Publishing either player type for an ID that has no row must return False.
            Assert.False(Host().Publish(TemplateType.VedioPlayer, "999999"))
            Assert.False(Host().Publish(TemplateType.HDPlayer, "999999"))
        End Sub

        ''' <summary>No HD videos in the suite's database: the first page is written all the same.</summary>
        <Fact>
        Public Sub EmptyAllVideosListWritesItsFirstPage()
            Assert.True(Host().Publish(TemplateType.HDAllVedioList, Nothing))
            ' The first page's name follows the all-videos pattern, as in "Default_0_5.htm" for
            ' page 5.
            Assert.True(File.Exists(Path.Combine(_site, "html", "hd", "all", "Default_0_1.htm")))
        End Sub

        ''' <summary>UserDate: the members who joined in the range get their pages, with name and videos.</summary>
        <Fact>
        Public Sub UsersOfADateRangeGetPagesWithNameAndVideos()
            Dim mark = Guid.NewGuid.ToString("N").Substring(0, 8)
            Dim ids = {Guid.NewGuid, Guid.NewGuid}
            Using con As New SqlClient.SqlConnection(Conn)
                con.Open()
                For i = 0 To 1
                    ' The two users are created at 10:00 and 11:00 on 2001-02-03, both inside the
                    ' published range. Nick is set equal to UserName.
                    Sql(con, "INSERT INTO DT_Passport_Users (ID, UserName, Nick, CreationDate) VALUES (@i, @n, @n, @d)", "@i", ids(i), "@n", "u" & i & mark, "@d", New Date(2001, 2, 3, 10 + i, 0, 0))
                Next
                ' Only the second user, "u1" plus the mark, owns this video, so only that user's
                ' page is checked for it below.
                Sql(con, "INSERT INTO DT_Media_List (ID2, ChannelID, AlbumID, Name, UserName, Tag, IsApproved, IsConverted, UploadDate) VALUES (@m, @c, @c, @n, @u, @n, 1, 1, @d)",
                    "@m", Guid.NewGuid, "@c", Guid.Empty, "@n", "video-" & mark, "@u", "u1" & mark, "@d", Date.Now)
            End Using
            Assert.True(Host().PublishByDate(TemplateType.UserIndex, New Date(2001, 2, 3), New Date(2001, 2, 4)))
            For i = 0 To 1
                Dim page = File.ReadAllText(Path.Combine(_site, "html", "user", "UserHome_" & ids(i).ToString & ".htm"))
                Assert.Contains("<h1>u" & i & mark & "</h1>", page)
            Next
            Assert.Contains("video-" & mark, File.ReadAllText(Path.Combine(_site, "html", "user", "UserHome_" & ids(1).ToString & ".htm")))
        End Sub

        <Fact>
        Public Sub PathBuildersFollowCachableConfigs()
            ' This is in the same order as Paths. The last entry shows getChanListPinotPath("7",
            ' True) giving a query-string URL of type HDmedia rather than a file.
            Assert.Equal(New String() {
                "/html/list/List_7_0_1.htm", "/html/hd/list/HDList_7_0_3.htm", "",
                "/html/hd/album/AlbumHD_a1_0_2.htm", "/html/hd/all/Default_0_5.htm",
                "/html/channels/Default_0_1.htm", "/html/hd/albums/Default_0_1.htm",
                "/html/ChanList.htm?action=GetPageData&PageNo=1&type=HDmedia&oder=Point&id=7"}, Host().Paths())
        End Sub

        ''' <summary>The published pages' member links name the files in their case: after a start the site answers 404 to another case.</summary>
        <Fact>
        Public Sub MemberLinksNameTheSitesFiles()
            ' The same upward search for the solution folder as in Host.
            Dim src = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(src, "Zenvanex.sln"))
                src = Path.GetDirectoryName(src.TrimEnd(Path.DirectorySeparatorChar))
            End While
            src = Path.Combine(src, "Zenvanex.Website", "src")
            ' Each page becomes its path under src with forward slashes, keeping the leading
            ' separator: "...\src\Member\Index.aspx" becomes "/Member/Index.aspx".
            Dim pages = Directory.GetFiles(src, "*.aspx", SearchOption.AllDirectories).Select(Function(f) f.Substring(src.Length).Replace(Path.DirectorySeparatorChar, "/"c))
            ' Collection Contains uses ordinal, case-sensitive string equality, so
            ' PathCollection's values must match the files' case exactly.
            Assert.Contains(CStr(Zenvanex.Analysis.DataBind.Items.PathCollection.MemberCenter), pages)
            Assert.Contains(Zenvanex.Analysis.DataBind.Items.PathCollection.Upload, pages)
        End Sub
    End Class
End Namespace
