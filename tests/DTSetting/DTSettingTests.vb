Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DT_Setting

''' <summary>
''' FormMain's own ConfigSave, ConfigLoad and InitOtherPathByWebRoot and FormDbSetting's test of the
''' connection, on forms that are built but not shown (Mono's Windows Forms needs an X display: test.sh starts Xvfb when none is set).
''' </summary>
<Collection("DTSetting")>
Public Class DTSettingTests

    ' Calls a private method of the form in folder dir; closes every message box it shows and
    ' returns "caption|text" of each.
    Friend Shared Function Run(form As Form, dir As String, method As String, ParamArray args() As Object) As List(Of String)
        Dim shown As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f IsNot form Then
                                       shown.Add(f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)))
                                       f.Close()
                                   End If
                               Next
                           End Sub
        Dim old = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        t.Start()
        Try
            form.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
        Finally
            t.Dispose()
            Environment.CurrentDirectory = old
        End Try
        Return shown
    End Function

    Private Shared Function Ctl(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Iterator Function All(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each d In All(c)
                Yield d
            Next
        Next
    End Function

    Private Shared Function NewDir() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "dts-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ' Every text box and check box ConfigSave writes comes back through ConfigLoad into a new form,
    ' a value with & as typed.
    <Fact>
    Public Sub ConfigSaveThenLoadRoundTrip()
        Dim dir = NewDir()
        Dim saved As New Dictionary(Of String, String)
        Using form As New FormMain()
            Dim i = 0
            For Each c In All(form)
                i += 1
                If TypeOf c Is TextBox Then c.Text = c.Name & "\值&" & i : saved(c.Name) = c.Text
                If TypeOf c Is CheckBox Then CType(c, CheckBox).Checked = (i Mod 2 = 0) : saved(c.Name) = CStr(i Mod 2 = 0)
            Next
            Assert.Equal({"鼎太播客提示：|保存成功！"}, Run(form, dir, "ConfigSave"))
        End Using
        Assert.Equal(22, saved.Count)
        Using form As New FormMain()
            Assert.Empty(Run(form, dir, "ConfigLoad"))
            For Each kv In saved
                Dim c = form.Controls.Find(kv.Key, True).Single()
                Assert.Equal(kv.Value, If(TypeOf c Is CheckBox, CStr(CType(c, CheckBox).Checked), c.Text))
            Next
        End Using
    End Sub

    ' No DT_ConvertServer.Config in the folder: the tool says so and leaves the fields as they are.
    <Fact>
    Public Sub ConfigLoadWithoutFileShowsMessage()
        Using form As New FormMain()
            Ctl(Of TextBox)(form, "Txt_MaxThread").Text = "7"
            Dim shown = Run(form, NewDir(), "ConfigLoad")
            Assert.Contains("DT_ConvertServer.Config", shown.Single())
            Assert.Equal("7", Ctl(Of TextBox)(form, "Txt_MaxThread").Text)
        End Using
    End Sub

    ' "Set all" from a site root: the first add's connectionString of the site's
    ' ConnectionStrings.config and the ServerSite media folders; a root without that file is refused.
    <Fact>
    Public Sub SetAllFromSiteFolder()
        Dim root = NewDir()
        Dim sys = Path.Combine(root, "Zenvanex.Website", "App_Data", "Config", "System")
        Directory.CreateDirectory(sys)
        File.WriteAllText(Path.Combine(sys, "ConnectionStrings.config"),
            "<connectionStrings><clear /><add name=""LocalSqlServer"" connectionString=""Data Source=h,1;Initial Catalog=Z"" /><add name=""B"" connectionString=""other"" /></connectionStrings>")
        Using form As New FormMain()
            Assert.Empty(Run(form, root, "InitOtherPathByWebRoot", root))
            Assert.Equal("Data Source=h,1;Initial Catalog=Z", Ctl(Of TextBox)(form, "Txt_ConnStr").Text)
            Assert.Equal(root & "\Zenvanex.ServerSite\Uploads\", Ctl(Of TextBox)(form, "Txt_VideoFilePath").Text)
            Assert.Equal(root & "\Zenvanex.ServerSite\Medias\Uploads\streams\_definst_\MP4\", Ctl(Of TextBox)(form, "Txt_MP4Path").Text)
            Assert.Equal(root & "\FFMPEG\", Ctl(Of TextBox)(form, "Txt_ConvertProviderPath").Text)

            Dim empty = NewDir()
            Assert.StartsWith("警告|", Run(form, empty, "InitOtherPathByWebRoot", empty).Single())
            Assert.Equal("Data Source=h,1;Initial Catalog=Z", Ctl(Of TextBox)(form, "Txt_ConnStr").Text)
        End Using
    End Sub

    ' The database dialog against the SQL stand-in (test.sh starts it): a wrong password shows the
    ' error and leaves connStr empty; the right one fills it.
    <Fact>
    Public Sub DbSettingTestsTheConnection()
        Dim cs As New Data.SqlClient.SqlConnectionStringBuilder(Configuration.ConfigurationManager.ConnectionStrings("LocalSqlServer").ConnectionString)
        Using dlg As New FormDbSetting()
            Ctl(Of TextBox)(dlg, "Txt_Server").Text = cs.DataSource
            Ctl(Of TextBox)(dlg, "Txt_DbName").Text = cs.InitialCatalog
            Ctl(Of TextBox)(dlg, "Txt_UserName").Text = cs.UserID
            Ctl(Of TextBox)(dlg, "Txt_PassWord").Text = "wrong"
            Assert.StartsWith("错误|", Run(dlg, Environment.CurrentDirectory, "btnSave_Click", Nothing, EventArgs.Empty).Single())
            Assert.Null(dlg.connStr)
            Ctl(Of TextBox)(dlg, "Txt_PassWord").Text = cs.Password
            Assert.Empty(Run(dlg, Environment.CurrentDirectory, "btnSave_Click", Nothing, EventArgs.Empty))
            Assert.Equal($"Data Source={cs.DataSource};Initial Catalog={cs.InitialCatalog};User ID={cs.UserID};Password={cs.Password};", dlg.connStr)
        End Using
    End Sub

End Class
