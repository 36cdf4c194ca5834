' AL_Server stand-in: a small replacement of the AL_Server WCF service, implementing JALREVIA's own
' IServiceWCF. SQL runs through SqlClient on the SQL stand-in; cache XMLs, rules and templates are
' kept in memory per web site for as long as the service runs. It takes any activation code
' (inActiveCode is not checked).
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports JALREVIA.ALServer

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, IncludeExceptionDetailInFaults:=True)>
Public Class ServiceWCF
    Implements IServiceWCF

    Public Shared ConnectionString As String

    Private ReadOnly Caches As New List(Of CacheXML)
    Private ReadOnly Rules As New List(Of CacheRule)
    Private ReadOnly Templates As New List(Of CacheTemplate)

#Region "SQL"

    Private Function Command(ByVal sql As String) As SqlCommand
        Dim conn As New SqlConnection(ConnectionString)
        conn.Open()
        Return New SqlCommand(sql, conn)
    End Function

    Public Function ExecDataTable(ByVal inActiveCode As String, ByVal inSQL As String, ByVal inTableNum As Integer) As DataTable Implements IServiceWCF.ExecDataTable
        Dim ds As New DataSet
        Using cmd As SqlCommand = Command(inSQL), conn As SqlConnection = cmd.Connection
            Call New SqlDataAdapter(cmd).Fill(ds)
        End Using
        ' A table needs a name to go over WCF; the adapter names them Table, Table1, ...
        Return ds.Tables(inTableNum).Copy()
    End Function

    Public Function ExecNonQuery(ByVal inActiveCode As String, ByVal inSQL As String) As Integer Implements IServiceWCF.ExecNonQuery
        Using cmd As SqlCommand = Command(inSQL), conn As SqlConnection = cmd.Connection
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function ExecScalar(ByVal inActiveCode As String, ByVal inSQL As String) As String Implements IServiceWCF.ExecScalar
        Using cmd As SqlCommand = Command(inSQL), conn As SqlConnection = cmd.Connection
            Return Convert.ToString(cmd.ExecuteScalar())
        End Using
    End Function

#End Region

#Region "Helpers"

    Private Shared Function Same(ByVal a As String, ByVal b As String) As Boolean
        Return String.Equals(If(a, ""), If(b, ""), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>A blank filter matches any value.</summary>
    Private Shared Function Match(ByVal filter As String, ByVal value As String) As Boolean
        Return String.IsNullOrEmpty(filter) OrElse Same(filter, value)
    End Function

    ''' <summary>A copy to send; isEmptyContent leaves Content out and sets IsEmpty.</summary>
    Private Shared Function Send(Of T)(ByVal item As T, ByVal isEmptyContent As Boolean) As T
        If item Is Nothing OrElse Not isEmptyContent Then Return item
        Dim s As New DataContractSerializer(GetType(T)), m As New IO.MemoryStream
        s.WriteObject(m, item)
        m.Position = 0
        Dim c As Object = s.ReadObject(m)
        c.Content = Nothing
        c.IsEmpty = True
        Return c
    End Function

    ''' <summary>Inserts item, or replaces found only if isReplace; stamps the dates. Returns the rows saved.</summary>
    Private Shared Function Save(Of T)(ByVal list As List(Of T), ByVal item As T, ByVal found As T, ByVal isReplace As Boolean) As Integer
        If found IsNot Nothing AndAlso Not isReplace Then Return 0
        Dim o As Object = item
        o.ModDate = Now
        o.CreateDate = If(found Is Nothing, Now, CObj(found).CreateDate)
        o.IsEmpty = False
        list.Remove(found)
        list.Add(item)
        Return 1
    End Function

#End Region

#Region "Cache XMLs"

    Public Function CacheGetXMLs(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal isEmptyContent As Boolean, ByVal inParam As String, ByVal inMID As String, ByVal inOrderType As Integer) As CacheXML() Implements IServiceWCF.CacheGetXMLs
        Dim q = Caches.Where(Function(c) Match(inWebID, c.WebSiteID) AndAlso Match(inRuleName, c.RuleName) AndAlso Match(inDataName, c.DataName) AndAlso Match(inParam, c.Param) AndAlso Match(inMID, c.MID))
        ' inOrderType 1: last modified first; otherwise in the order they were first saved.
        q = If(inOrderType = 1, q.OrderByDescending(Function(c) c.ModDate), q.OrderBy(Function(c) c.CreateDate))
        Return q.Select(Function(c) Send(c, isEmptyContent)).ToArray()
    End Function

    Private Function FindXML(ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal inMID As String, ByVal inParam As String) As CacheXML
        Return Caches.Find(Function(c) Same(inWebID, c.WebSiteID) AndAlso Same(inRuleName, c.RuleName) AndAlso Same(inDataName, c.DataName) AndAlso Same(inMID, c.MID) AndAlso Same(inParam, c.Param))
    End Function

    Public Function CacheGetXML(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal inMID As String, ByVal inParam As String) As CacheXML Implements IServiceWCF.CacheGetXML
        Return FindXML(inWebID, inRuleName, inDataName, inMID, inParam)
    End Function

    Public Function CacheDelXML(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal inMID As String, ByVal inParam As String) As Boolean Implements IServiceWCF.CacheDelXML
        Return Caches.Remove(FindXML(inWebID, inRuleName, inDataName, inMID, inParam))
    End Function

    Public Function CacheSaveXML(ByVal inActiveCode As String, ByVal inCacheXML As CacheXML, ByVal isReplace As Boolean) As Integer Implements IServiceWCF.CacheSaveXML
        With inCacheXML
            Return Save(Caches, inCacheXML, FindXML(.WebSiteID, .RuleName, .DataName, .MID, .Param), isReplace)
        End With
    End Function

#End Region

#Region "Rules"

    Public Function RuleGetXmls(ByVal inActiveCode As String, ByVal inWebID As String, ByVal isEmptyContent As Boolean, ByVal isWebRule As Boolean) As CacheRule() Implements IServiceWCF.RuleGetXmls
        Return Rules.Where(Function(r) Match(inWebID, r.WebSiteID) AndAlso r.IsWebRule = isWebRule).Select(Function(r) Send(r, isEmptyContent)).ToArray()
    End Function

    Public Function RuleGetXml(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal isWebRule As Boolean) As CacheRule Implements IServiceWCF.RuleGetXml
        Return Rules.Find(Function(r) Same(inWebID, r.WebSiteID) AndAlso Same(inRuleName, r.RuleName) AndAlso r.IsWebRule = isWebRule)
    End Function

    Public Function RuleSaveXML(ByVal inActiveCode As String, ByVal inCacheRule As CacheRule, ByVal isReplace As Boolean, ByVal isWebRule As Boolean) As Integer Implements IServiceWCF.RuleSaveXML
        inCacheRule.IsWebRule = isWebRule
        Return Save(Rules, inCacheRule, RuleGetXml(inActiveCode, inCacheRule.WebSiteID, inCacheRule.RuleName, isWebRule), isReplace)
    End Function

    Public Function RulesClear(ByVal inActiveCode As String, ByVal inWebID As String, ByVal isWebRule As Boolean) As Integer Implements IServiceWCF.RulesClear
        Return Rules.RemoveAll(Function(r) Same(inWebID, r.WebSiteID) AndAlso r.IsWebRule = isWebRule)
    End Function

#End Region

#Region "Templates"

    Public Function TemplateGetXmls(ByVal inActiveCode As String, ByVal inWebID As String, ByVal isEmptyContent As Boolean) As CacheTemplate() Implements IServiceWCF.TemplateGetXmls
        Return Templates.Where(Function(t) Match(inWebID, t.WebSiteID)).Select(Function(t) Send(t, isEmptyContent)).ToArray()
    End Function

    Public Function TemplateGetXml(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inTemplateName As String) As CacheTemplate Implements IServiceWCF.TemplateGetXml
        Return Templates.Find(Function(t) Same(inWebID, t.WebSiteID) AndAlso Same(inTemplateName, t.TemplateName))
    End Function

    Public Function TemplateSaveXML(ByVal inActiveCode As String, ByVal inCacheTemplate As CacheTemplate, ByVal isReplace As Boolean) As Integer Implements IServiceWCF.TemplateSaveXML
        Return Save(Templates, inCacheTemplate, TemplateGetXml(inActiveCode, inCacheTemplate.WebSiteID, inCacheTemplate.TemplateName), isReplace)
    End Function

    Public Function TemplatesClear(ByVal inActiveCode As String, ByVal inWebID As String) As Integer Implements IServiceWCF.TemplatesClear
        Return Templates.RemoveAll(Function(t) Same(inWebID, t.WebSiteID))
    End Function

#End Region

End Class
