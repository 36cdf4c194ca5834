' Example of JALREVIA: a query and a cache XML, rule and template saved, read back and deleted
' through ProviderFactory.Proxy. App.config points ServerAddress at AL_Server on this machine.
Imports JALREVIA
Imports JALREVIA.ALServer

Module Program

    Sub Main(ByVal args As String())
        Dim proxy As IServiceWCF = ProviderFactory.Proxy
        Dim code As String = ""
        Dim web As String = "example"
        Dim sql As String = If(args.Length > 0, args(0), "SELECT TOP 5 ID, Name, StartDate, EndDate FROM DT_Media_Ads")

        Dim table As DataTable = proxy.ExecDataTable(code, sql, 0)
        Console.WriteLine(String.Join(vbTab, table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        For Each row As DataRow In table.Rows
            Console.WriteLine(String.Join(vbTab, row.ItemArray))
        Next

        Dim xml As New CacheXML With {.WebSiteID = web, .RuleName = "index", .DataName = "news", .MID = "1", .Param = "", .Content = "<news><item>Hello</item></news>"}
        proxy.CacheSaveXML(code, xml, True)
        Dim x As CacheXML = proxy.CacheGetXML(code, web, "index", "news", "1", "")
        Console.WriteLine("cache XML: " & x.Content & " (saved " & x.CreateDate & ")")
        Console.WriteLine("deleted: " & proxy.CacheDelXML(code, web, "index", "news", "1", ""))

        proxy.RuleSaveXML(code, New CacheRule With {.WebSiteID = web, .RuleName = "index", .Url = "/index.html", .RotateTimes = 60, .Content = "<rule/>"}, True, True)
        Dim r As CacheRule = proxy.RuleGetXml(code, web, "index", True)
        Console.WriteLine("rule: " & r.RuleName & " " & r.Url & " " & r.Content)
        Console.WriteLine("rules cleared: " & proxy.RulesClear(code, web, True))

        proxy.TemplateSaveXML(code, New CacheTemplate With {.WebSiteID = web, .TemplateName = "index", .Content = "<html>$title</html>"}, True)
        Dim t As CacheTemplate = proxy.TemplateGetXml(code, web, "index")
        Console.WriteLine("template: " & t.TemplateName & " " & t.Content)
        Console.WriteLine("templates cleared: " & proxy.TemplatesClear(code, web))
    End Sub

End Module
