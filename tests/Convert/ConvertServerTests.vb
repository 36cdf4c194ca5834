Imports System.Data.SqlClient
Imports System.IO
Imports DT_ConvertServer

' One collection with DTSettingTests, whose Run closes every message box that is open.
<Collection("DTSetting")>
Public Class ConvertServerTests
    ''' <summary>
    ''' Goes two folders up from the test assembly's base directory. SetUp finds setup-converter.sh
    ''' from here, so it holds only while the tests run two levels below the repository root.
    ''' </summary>
    Private Shared ReadOnly RepoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))

    ''' <summary>
    ''' A fresh folder under the system temp path for each call; nothing here deletes it.
    ''' </summary>
    Private Shared Function TempDir() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "convert-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' Starts the program without the shell, adds any given environment variables, and blocks until
    ''' it exits. Any non-zero exit code fails the calling test.
    ''' </summary>
    Private Shared Sub Run(file As String, args As String, Optional env As Dictionary(Of String, String) = Nothing)
        Dim info As New ProcessStartInfo(file, args) With {.UseShellExecute = False}
        If env IsNot Nothing Then
            For Each pair In env
                info.EnvironmentVariables(pair.Key) = pair.Value
            Next
        End If
        Using p = Process.Start(info)
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    ''' <summary>A folder set up the README's way: converter links, media folders, the config.</summary>
    Private Shared Function SetUp() As String
        Dim dir = TempDir()
        ' The script path is quoted so spaces survive. EXE_DIR and MEDIA_DIR send the converter
        ' links and media folders into the temp folder and its FileServer subfolder.
        Run("bash", """" & Path.Combine(RepoRoot, "DT_ConvertServer", "setup-converter.sh") & """",
            New Dictionary(Of String, String) From {{"EXE_DIR", dir}, {"MEDIA_DIR", Path.Combine(dir, "FileServer")}})
        Return dir
    End Function

    <Fact>
    Public Sub LoadConfigReadsTheSettingsToolsFile()
        Dim dir = TempDir()
        Dim file = Path.Combine(dir, "DT_ConvertServer.Config")
        ' As DT_Setting writes it: comments, ideographic-space indentation, keys in any case.
        Dim pad = ChrW(12288) & ChrW(12288)
        ' Key spellings such as "FlvMeidaInfo" and "3GPPATH" are written as the loader expects
        ' them. The ideographic spaces and the comment sit between elements, so the loader must
        ' skip them.
        IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""utf-8""?><appSettings>" & pad &
            "<!-- 秒 --><add key=""timerinterval"" value=""5"" />" & pad & "<add key=""MaxThread"" value=""3"" />" &
            "<add key=""IsDebug"" value=""1"" /><add key=""ConnStr"" value=""Data Source=x"" />" &
            "<add key=""VideoFilePath"" value=""/v/"" /><add key=""ImageFilePath"" value=""/i/"" />" &
            "<add key=""ConvertProviderPath"" value=""/c/"" /><add key=""DgvConvertProviderPath"" value=""/d/"" />" &
            "<add key=""FlvPath"" value=""/f/"" /><add key=""3GPPATH"" value=""/3/"" /><add key=""DgvPath"" value=""/g/"" />" &
            "<add key=""DgpPath"" value=""/p/"" /><add key=""MP4Path"" value=""/m/"" /><add key=""DgvUrl"" value=""http://h/"" />" &
            "<add key=""IsTo3GP"" value=""1"" /><add key=""IsToDGV"" value=""0"" /><add key=""IsToMP4"" value=""true"" />" &
            "<add key=""ImageCount"" value=""4"" /><add key=""FlvMeidaInfo"" value=""56,22050,500,15,320x240"" />" &
            "<add key=""3gpMeidaInfo"" value="""" /><add key=""HD_FlvMeidaInfo"" value=""128, 44100 ,abc,25.5,640X480"" />" &
            "<add key=""HD_3gpMeidaInfo"" value=""12,8000,-5,x,352"" /></appSettings>")

        Assert.True(ModuleAL.LoadConfig(file))
        ' TimerInterval is given in seconds and comes back multiplied by 1000: 5 becomes 5000.0.
        Assert.Equal(5000.0, ModuleAL.TimerInterval)
        Assert.Equal(3, ModuleAL.MaxThread)
        Assert.Equal(1, ModuleAL.IsDebug)
        Assert.Equal("Data Source=x", ModuleAL.ConnStr)
        Assert.Equal({"/v/", "/i/", "/f/", "/3/", "/g/", "/p/", "/m/", "http://h/", "/c/", "/d/"},
                     {xVideoFilePath, xImageFilePath, xFlvPath, x3gpPath, xDgvPath, xDgpPath, xmp4Path, xDgvURL, xConvertProviderPath, xDgvConvertProviderPath})
        ' Only "1" turns a flag on: "0" and "true" both read as False.
        Assert.Equal({True, False, False}, {xIsTo3GP, xIsToDGV, xIsToMP4})
        Assert.Equal(4, xImageCount)
        Dim f = xFlvMediaInfo
        ' A media string is AB,AR,BIT,FPS,WxH: "56,22050,500,15,320x240" gives AB 56, AR 22050,
        ' BIT 500, FPS 15, width 320, height 240.
        Assert.Equal({56, 22050, 500, 320, 240}, {f.AB, f.AR, f.BIT, f.Width, f.Height})
        Assert.Equal(15.0, f.FPS)
        ' A missing or bad part is 0; the rest still count.
        f = xFlvMediaInfo_HD
        ' Spaces around parts are trimmed and "640X480" splits on an upper-case X too. "abc"
        ' leaves BIT at 0 while FPS 25.5 keeps its fraction.
        Assert.Equal({128, 44100, 0, 640, 480}, {f.AB, f.AR, f.BIT, f.Width, f.Height})
        Assert.Equal(25.5, f.FPS)
        f = x3GPMediaInfo_HD
        ' In "12,8000,-5,x,352" the -5 becomes BIT 0, "x" becomes FPS 0, and "352" without a
        ' separator gives width and height 0.
        Assert.Equal({12, 8000, 0, 0, 0}, {f.AB, f.AR, f.BIT, f.Width, f.Height})
        Assert.Equal(0.0, f.FPS)
        ' The empty 3gp string leaves the plain 3GP size at 320x240.
        Assert.Equal("320x240", x3GPMediaInfo.WidthAndHeight)
    End Sub

    <Fact>
    Public Sub LoadConfigFailsOnMissingBrokenOrIncompleteFiles()
        Dim dir = TempDir()
        ' Each failure is a different case: a missing file; an unescaped & that breaks the XML; a
        ' root other than appSettings; and an appSettings holding only TimerInterval. The last
        ' must fail because other keys are missing.
        Assert.False(ModuleAL.LoadConfig(Path.Combine(dir, "none.Config")))
        Dim file = Path.Combine(dir, "DT_ConvertServer.Config")
        IO.File.WriteAllText(file, "<appSettings><add key=""ConnStr"" value=""a & b"" /></appSettings>")
        Assert.False(ModuleAL.LoadConfig(file))
        IO.File.WriteAllText(file, "<configuration><add key=""TimerInterval"" value=""5"" /></configuration>")
        Assert.False(ModuleAL.LoadConfig(file))
        IO.File.WriteAllText(file, "<appSettings><add key=""TimerInterval"" value=""5"" /></appSettings>")
        Assert.False(ModuleAL.LoadConfig(file))
    End Sub

    ' DT_Setting's 一键设置 with the root folder setup made, then save: the service reads the tool's
    ' Windows folders as this system's paths, which are setup's converter and file-server folders.
    <Fact>
    Public Sub ServiceReadsTheFoldersOfTheSettingsToolsOneKeySetting()
        Dim dir = SetUp()
        Using form As New DT_Setting.FormMain()
            Assert.Empty(DTSettingTests.Run(form, dir, "ConfigLoad"))
            Assert.Empty(DTSettingTests.Run(form, dir, "InitOtherPathByWebRoot", Path.Combine(dir, "SiteRoot")))
            DTSettingTests.Run(form, dir, "ConfigSave")
        End Using
        Assert.True(ModuleAL.LoadConfig(Path.Combine(dir, "DT_ConvertServer.Config")))
        ' Paths come back ending in the platform separator, so the expected values add sep to
        ' Path.Combine.
        Dim sep = Path.DirectorySeparatorChar
        Assert.Equal(Path.Combine(dir, "SiteRoot", "Zenvanex.ServerSite", "Medias", "Uploads", "streams", "_definst_", "MP4") & sep, xmp4Path)
        Assert.Equal(Path.Combine(dir, "FFMPEG") & sep, xConvertProviderPath)
        ' The FFMPEG.exe link made by SetUp must be found through the path read back, and the MP4
        ' and image folders must exist.
        Assert.True(File.Exists(xConvertProviderPath & "FFMPEG.exe") AndAlso Directory.Exists(xmp4Path) AndAlso Directory.Exists(xImageFilePath))
    End Sub

    <Fact>
    Public Sub GetMediaInfoReadsMplayersIdentifyLines()
        Dim dir = SetUp()
        Assert.True(ModuleAL.LoadConfig(Path.Combine(dir, "DT_ConvertServer.Config")))
        Dim clip = Path.Combine(dir, "clip.avi")
        ' Builds a 2-second, 176x144, 10 fps clip. The length range of 1.9 to 2.1 allows for
        ' rounding in the reported duration.
        Run("ffmpeg", "-nostdin -loglevel error -y -f lavfi -i testsrc=duration=2:size=176x144:rate=10 -c:v mpeg4 """ & clip & """")
        Dim info = MediaConvert.GetMediaInfo(clip)
        Assert.Equal({176, 144}, {info.Width, info.Height})
        Assert.InRange(info.Length, 1.9, 2.1)
        Assert.Equal(10.0, info.FPS)
    End Sub

    Private Shared Function Sql(text As String, ParamArray values() As Object) As Object
        Using conn As New SqlConnection(ModuleAL.ConnStr), cmd As New SqlCommand(text, conn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            conn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    <Fact>
    Public Sub ServiceConvertsQueuedClipAndFailsMissingFile()
        Dim dir = SetUp()
        Assert.True(ModuleAL.LoadConfig(Path.Combine(dir, "DT_ConvertServer.Config")))
        Dim name = "clip" & Guid.NewGuid().ToString("N")
        ' Only the source named by the first media row (FileName name) exists. The other two list
        ' rows point at name & "-missing".
        Run("ffmpeg", "-nostdin -loglevel error -y -f lavfi -i testsrc=duration=2:size=320x240:rate=15 -f lavfi -i sine=duration=2 -shortest -c:v mpeg4 -c:a aac """ & Path.Combine(xVideoFilePath, name & ".avi") & """")
        ' The third is an FLV whose source is missing too: its copy must not end the thread.
        Dim ids = {Guid.NewGuid(), Guid.NewGuid(), Guid.NewGuid()}
        For i = 0 To 2
            Dim ext = If(i = 2, ".flv", ".avi")
            ' Convert rows are queued with IsConverted 0 and ImageTime 1. Their FileName is name
            ' plus the index, while the outputs checked below use the bare name.
            Sql("INSERT INTO DT_Media_Convert (ID, FileName, CurrentExt, ImageTime, IsConverted, IsHD, MediaType, Type) VALUES (@p0, @p1, @p2, 1, 0, 0, 0, 0)", ids(i), name & i, ext)
            Sql("INSERT INTO DT_Media_List (ID2, Name, Detail, FileName, FileExt, IsConverted) VALUES (@p0, 'Clip', 'About it', @p1, @p2, 0)", ids(i), If(i = 0, name, name & "-missing"), ext)
        Next

        ' Polled as the service's timer does: other tests' queued rows may take the threads first.
        Dim done = Function(id As Guid) CInt(Sql("SELECT IsConverted FROM DT_Media_Convert WHERE ID=@p0", id)) >= 3
        Dim until = DateTime.Now.AddSeconds(120)
        ' Each pass runs the service's Execute once and then sleeps a second. It stops when both
        ' failing rows reach state 3 or higher and the good row's list flag is set, or after 120
        ' seconds. The asserts below then report whatever state was reached.
        Do Until (done(ids(1)) AndAlso done(ids(2)) AndAlso CBool(Sql("SELECT IsConverted FROM DT_Media_List WHERE ID2=@p0", ids(0)))) OrElse DateTime.Now > until
            ServiceAL.Execute()
            Threading.Thread.Sleep(1000)
        Loop

        ' 3 marks the converted clip; 4 marks each row whose source was missing.
        Assert.Equal(3, CInt(Sql("SELECT IsConverted FROM DT_Media_Convert WHERE ID=@p0", ids(0))))
        Assert.Equal(4, CInt(Sql("SELECT IsConverted FROM DT_Media_Convert WHERE ID=@p0", ids(1))))
        Assert.Equal(4, CInt(Sql("SELECT IsConverted FROM DT_Media_Convert WHERE ID=@p0", ids(2))))
        Assert.True(CBool(Sql("SELECT IsConverted FROM DT_Media_List WHERE ID2=@p0", ids(0))))
        ' FileSize holds the clip's 2-second length as a time of day on a fixed base date.
        Assert.Equal(New DateTime(2000, 1, 1, 0, 0, 2), CDate(Sql("SELECT FileSize FROM DT_Media_List WHERE ID2=@p0", ids(0))))
        ' Every output must exist and be non-empty: FLV, a cover JPG, a numbered image, three 3GP
        ' variants, MP4, DGV and DGP.
        For Each f In {xFlvPath & name & ".flv", xImageFilePath & name & ".jpg", xImageFilePath & name & "_03.JPG",
                       x3gpPath & name & ".3gp", x3gpPath & name & "_2.3gp", x3gpPath & name & "_3.3gp",
                       xmp4Path & name & ".mp4", xDgvPath & name & ".dgv", xDgpPath & name & ".dgp"}
            Assert.True(New FileInfo(f).Length > 0, f)
        Next
        ' Four image files start with the name, two of which are named in the list above.
        Assert.Equal(4, Directory.GetFiles(xImageFilePath, name & "*").Length)
        ' The DGP file has three lines: the title, DgvURL joined with the DGV file name, and the
        ' detail.
        Assert.Equal({"Clip", xDgvURL & name & ".dgv", "About it"}, File.ReadAllLines(xDgpPath & name & ".dgp"))
    End Sub
End Class
