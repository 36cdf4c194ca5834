Imports System.IO
Imports NVelocity
Imports NVelocity.App
Imports NVelocity.Context

Namespace Publish
    ''' <summary>The template language of the project's templates, run the way Handle_New runs a template.</summary>
    Public Class TemplateEngineTests
        Public Class Site
            Public Shared ReadOnly Property Root As String = "/html/"
            Public Function Link(ByVal id As String, Optional ByVal hd As Boolean = False) As String
                Return Root & If(hd, "HDPlayer_", "Player_") & id
            End Function
        End Class

        Private Shared Function Render(ByVal text As String, ByVal ParamArray values() As Object) As String
            Dim dir = Path.Combine(Path.GetTempPath(), "nv-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(Path.Combine(dir, "template"))
            File.WriteAllText(Path.Combine(dir, "template", "t.html"), text, System.Text.Encoding.UTF8)
            Dim props As New Commons.Collections.ExtendedProperties()
            props.AddProperty("resource.loader", "file")
            props.AddProperty("file.resource.loader.path", Path.Combine(dir, "missing"))
            props.AddProperty("file.resource.loader.path", dir)
            Velocity.Init(props)
            Dim con As IContext = New VelocityContext
            For i = 0 To values.Length - 1 Step 2
                con.Put(values(i), values(i + 1))
            Next
            Dim sw As New StringWriter()
            Velocity.GetTemplate("/template/t.html", "utf-8").Merge(con, sw)
            Directory.Delete(dir, True)
            Return sw.ToString
        End Function

        <Fact>
        Public Sub ListPageWithRowsLinksAndPaging()
            Dim dt As New DataTable
            dt.Columns.Add("ID", GetType(Integer))
            dt.Columns.Add("Name")
            dt.Rows.Add(3, "猫")
            dt.Rows.Add(5, "dog")
            Dim text = "<h1>$Title</h1>#foreach($m in $Medias.Rows)[$velocityCount $m.Name $S.Link($m.ID, true) $S.Root]#end" & vbLf &
                "#set($next = $Page + 1)#if($Page >= $Count)last#elseif($Page == 1 && !($Count < 2))first $next#else mid#end" &
                " $!nothing|$nothing|${Title}x|$Count.ToString().Length|$Page.Missing"
            Assert.Equal("<h1>所有视频</h1>[1 猫 /html/HDPlayer_3 /html/][2 dog /html/HDPlayer_5 /html/]first 2 |$nothing|所有视频x|1|$Page.Missing",
                         Render(text, "Title", "所有视频", "Medias", dt, "S", New Site, "Page", 1, "Count", 3))
            Assert.Equal("mid", Render("#if($P == 1)one#elseif($P > 2)big#else mid#end", "P", "2").Trim)
            Assert.Equal("7.5|2|1|-3", Render("#set($a = 15 / 2.0)#set($b = 7 / 3)#set($c = 7 % 3)#set($d = 1 - 4)$a|$b|$c|$d"))
        End Sub

        <Fact>
        Public Sub UnclosedBlockAndMissingFileFail()
            Assert.Throws(Of Exception)(Function() Render("#if($a)x"))
            Assert.Throws(Of FileNotFoundException)(Function() Velocity.GetTemplate("/template/none.html", "utf-8"))
        End Sub
    End Class
End Namespace
