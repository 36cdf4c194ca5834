Imports Zenvanex.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' Url重写配置项集合
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class UrlRewriteCollection
    Inherits Xml.XmlInstance(Of UrlRewrite)

    Implements ICacheInstance

    ''' <summary>
    ''' 缓存键
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _CacheName As String = "Zenvanex.Web.UrlRewriteCollection"

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
        ' MapPath resolves the folder, and the file name is appended as plain text; a live
        ' HttpContext is required.
        MyBase.New(HttpContext.Current.Server.MapPath("/App_Data/Config/System/") & "UrlRewrite.config")
        ' The root element must be named urlrewrite, or mainNode is Nothing and the loop throws
        ' NullReferenceException.
        Dim mainNode As System.Xml.XmlNode = Me.XmlDocument.SelectSingleNode(Me.RootNodeName)
        For Each Node As System.Xml.XmlNode In mainNode.ChildNodes
            If Node.NodeType <> System.Xml.XmlNodeType.Comment AndAlso Node.Name.ToLower() = "add" Then
                Dim domain As System.Xml.XmlAttribute = Node.Attributes("domain")
                Dim directory As System.Xml.XmlAttribute = Node.Attributes("directory")
                Dim name As System.Xml.XmlAttribute = Node.Attributes("name")
                Dim path As System.Xml.XmlAttribute = Node.Attributes("path")
                Dim pattern As System.Xml.XmlAttribute = Node.Attributes("pattern")
                Dim page As System.Xml.XmlAttribute = Node.Attributes("page")
                Dim querystring As System.Xml.XmlAttribute = Node.Attributes("querystring")
                ' A rule is loaded only if all seven attributes are present, even when some of
                ' them are empty. Missing any one, including querystring, drops the rule silently.
                If domain IsNot Nothing AndAlso _
                   directory IsNot Nothing AndAlso _
                   name IsNot Nothing AndAlso _
                   path IsNot Nothing AndAlso _
                   pattern IsNot Nothing AndAlso _
                   page IsNot Nothing AndAlso _
                   querystring IsNot Nothing Then
                    ' The rule is added in file order, and GetItem returns the first rule that
                    ' matches, so order in the file decides which rule wins.
                    Me.Items.Add(New UrlRewrite(name.Value, path.Value, pattern.Value, page.Value, querystring.Value, domain.Value, directory.Value))
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' 名称
    ''' </summary>
    Public Overrides ReadOnly Property RootNodeName() As String
        Get
            Return "urlrewrite"
        End Get
    End Property

    Private ReadOnly Property __CacheName() As String Implements ICacheInstance.CacheName
        Get
            ' GetInstance below does not read or write Application state with this key.
            Return UrlRewriteCollection._CacheName
        End Get
    End Property

#Region " 实例 "

    ''' <summary>
    ''' 用于防止多重访问同时实例(导致出错)的Object对象
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared lockHelper As New Object

    ''' <summary>
    ''' 获取Url重写配置实例
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetInstance() As UrlRewriteCollection
        ' Each call builds a new collection and re-reads UrlRewrite.config. Edits to the file are
        ' seen on the next call, and changes made through the indexer or RemoveByKey stay with
        ' that one instance.
        Return New UrlRewriteCollection()
    End Function

#End Region

    ''' <summary>
    ''' 根据名称索引
    ''' </summary>
    Default Public Overloads Property Item(ByVal name As String) As UrlRewrite
        Get
            Dim result As UrlRewrite = Nothing
            For Each entry As Object In Me.Items
                ' This is a case-insensitive match on Name, and the first rule found is returned,
                ' or Nothing if none matches.
                If entry.GetType() Is GetType(UrlRewrite) AndAlso DirectCast(entry, UrlRewrite).Name.ToLower() = name.ToLower() Then
                    result = DirectCast(entry, UrlRewrite)
                    Exit For
                End If
            Next
            Return result
        End Get
        Set(ByVal value As UrlRewrite)
            Dim index As Integer = 0
            For Each pattern As Object In MyBase.Items
                ' Only the first rule with a matching name is replaced in place; an unknown name
                ' adds nothing.
                If pattern.GetType() Is GetType(UrlRewrite) AndAlso DirectCast(pattern, UrlRewrite).Name.ToLower() = name.ToLower() Then
                    MyBase.Item(index) = value
                    Exit For
                End If
                index += 1
            Next
        End Set
    End Property

    ''' <summary>
    ''' 根据名称移除
    ''' </summary>
    ''' <param name="name"></param>
    ''' <remarks></remarks>
    Public Sub RemoveByKey(ByVal name As String)
        Dim item As UrlRewrite = Nothing
        For Each entry As Object In MyBase.Items
            ' Only the first rule with a matching name is removed; any later rules with the same
            ' name remain.
            If entry.GetType() Is GetType(UrlRewrite) AndAlso DirectCast(entry, UrlRewrite).Name.ToLower() = name.ToLower() Then
                item = DirectCast(entry, UrlRewrite)
                Exit For
            End If
        Next
        Me.Items.Remove(item)
    End Sub

    ''' <summary>
    ''' 获取匹配的Rewrite配置项
    ''' </summary>
    ''' <param name="domain"></param>
    ''' <param name="pattern"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItem(ByVal domain As String, ByVal pattern As String, _
                                   ByRef match As Match) As UrlRewrite
        Dim url_r As UrlRewrite
        For Each url_r In MyBase.Items
            ' Regex.Match returns only the first match. For input "abc", a Domain of ".*" matches
            ' "abc" and the rule is checked further, while a Domain of "b" matches only "b" and
            ' the rule is skipped.
            match = Regex.Match(domain.ToLower(), url_r.Domain)
            If match.Value = domain.ToLower() Then
                ' match is overwritten with the path match, so on success the caller gets the
                ' path's groups. With a rule Pattern of "^/news/(\d+)\.html$", the path
                ' "/News/12.html" is lower-cased and matches, and Groups(1) is "12".
                match = Regex.Match(pattern.ToLower(), url_r.Pattern)
                If match.Success Then
                    Return url_r
                End If
            End If
        Next
        ' When no rule fits, match is left holding the last attempt, or unchanged if the
        ' collection is empty.
        Return Nothing
    End Function

End Class
