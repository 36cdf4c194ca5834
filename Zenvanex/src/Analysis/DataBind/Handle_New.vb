Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.Caching
Imports System.Web.Configuration
Imports NVelocity
Imports NVelocity.App
Imports NVelocity.Context

Namespace Analysis.DataBind

''' <summary>
''' Loads a template and its tag rows, puts each tag's value into a Velocity context, and renders
''' the page to text.
''' </summary>
Public Class Handle_New
    Private _Velocity As Velocity = Nothing
    Private _Props As Commons.Collections.ExtendedProperties = Nothing
    ''' <summary>
    ''' The context lives as long as the instance, so values put by earlier GetTemplate calls stay
    ''' visible to later ones.
    ''' </summary>
    Private _Con As IContext = New VelocityContext
    Private _cache As New Cache
    Private Shared ReadOnly _CombineLock As New Object
    'template
    Private _IndexTemp As Template = Nothing
    '模板对应的标记
    Private _TagsIndex As DataTable = Nothing
    Private _ISysTag As Analysis.DataBind.ISysTag
    ''' <summary>
    ''' Read once per instance; when true, the generated combined template file is kept on disk.
    ''' </summary>
    Private _Debug As Boolean = CType(WebConfigurationManager.AppSettings("Debug"), Boolean)
    Public Sub New()
        ' The field always starts as Nothing, so the engine is set up on every construction.
        If _Velocity Is Nothing Then VelocityInit()
    End Sub
    Public Property SysTag As Analysis.DataBind.ISysTag
        Get
            ' Reading SysTag before it is assigned throws. Rendering reads the field directly, so
            ' a template with system tag rows needs SysTag set first.
            If _ISysTag Is Nothing Then
                Throw New Exception("Sysem Tag Information is undefine!")
            End If
            Return _ISysTag
        End Get
        Set(ByVal value As Analysis.DataBind.ISysTag)
            _ISysTag = value
        End Set
    End Property
    Public Function GetTemplate(ByVal tempName As String, Optional isSysTemp As Boolean = True) As StringBuilder
        Dim str As String = tempName
        ' The template and its tag rows are cached in the application cache with no expiry. Edits
        ' to template files or tag rows are not seen until those entries leave the cache.
        ' Cache.Insert throws if the template came back as Nothing.
        _IndexTemp = CType(HttpContext.Current.Cache().Item(tempName), NVelocity.Template)
        If _IndexTemp Is Nothing Then
            _IndexTemp = GetTempByName(str)
            HttpContext.Current.Cache().Insert(tempName, _IndexTemp)
        End If
        ' The tag rows sit under the template name followed by "tags" and the system flag.
        Dim tagkey As String = tempName + "tags" + isSysTemp.ToString()
        _TagsIndex = CType(HttpContext.Current.Cache().Item(tagkey), DataTable)
        If _TagsIndex Is Nothing Then
            _TagsIndex = BLL.Tag.Provider.Tags.GetTagByTemplateName(str, isSysTemp)
            HttpContext.Current.Cache().Insert(tagkey, _TagsIndex)
        End If
        Return GetTemplateStringBuilder(_IndexTemp, _TagsIndex)
    End Function
    ''' <summary>
    ''' 获取编译过的模板
    ''' </summary>
    ''' <param name="temp"></param>
    ''' <param name="dt_tags"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTemplateStringBuilder(ByVal temp As Template, ByVal dt_tags As DataTable) As StringBuilder
        Dim tagContent As String = String.Empty
        Dim tagName As String = String.Empty
        Dim rowTagType As BLL.Tag.TagType
        ' System rows take their value from SysTag. Table rows run their SQL and put the result
        ' table. Any other row puts the TSql text itself as the value.
        For Each row As DataRow In dt_tags.Rows
            tagName = row.Item("Name").ToString
            rowTagType = CType(row.Item("Type"), BLL.Tag.TagType)
            If row.Item("IsSys") Then
                '获取系统数据
                _Con.Put(tagName, _ISysTag.GetTagValue(tagName))

            Else
                '获取数据库数据
                If row.Item("Type") = BLL.Tag.TagType.Table Then
                    '返回Table
                    _Con.Put(tagName, BLL.Tag.Provider.Tags.GetDTByTSql(row.Item("TSql").ToString))
                Else
                    _Con.Put(tagName, row.Item("TSql").ToString)

                End If

            End If

        Next
        '返回页面
        Dim sw As New StringWriter()
        ' Rendering happens only after every tag is in the context, so the template can use any of
        ' them.
        temp.Merge(_Con, sw)
        Return sw.GetStringBuilder
    End Function
    ''' <summary>
    ''' 初始化模板引擎
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VelocityInit()
        ' Template paths such as "/template/..." are resolved against the file loader path set
        ' here.
        _Velocity = New Velocity
        _Props = New Commons.Collections.ExtendedProperties()
        _Props.AddProperty("resource.loader", "file")
        _Props.AddProperty("file.resource.loader.path", IO.Path.GetDirectoryName(HttpContext.Current.Request.PhysicalPath))
        _Props.AddProperty("input.encoding", "gb2312")
        _Props.AddProperty("output.encoding", "gb2312")
        _Props.AddProperty("file.resource.loader.path", HttpContext.Current.Server.MapPath("~"))
        Velocity.Init(_Props)
    End Sub
    ''' <summary>
    ''' 获取模板信息
    ''' </summary>
    ''' <param name="tempName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTempByName(ByVal tempName As String) As Template
        Dim temp As String = ""
        ' A missing CacheModel setting makes ToLower throw. Values other than standard or combine
        ' return Nothing.
        Dim str = WebConfigurationManager.AppSettings("CacheModel")
        temp = BLL.Template.Provider.Templates.GetFileUrlByName(tempName)
        Select Case str.ToLower
            Case "standard"
                Return Velocity.GetTemplate(temp, "utf-8")
            Case "combine"
                Dim Css_str As String = ""
                Dim Script_str As String = ""
                Dim Meta_str As String = ""
                Dim Base_str As String = Zenvanex.Web.Common.ReadFile("/template/combine/base.html")
                ' Reads the body from the combine folder counterpart, e.g. "/template/a.html"
                ' becomes "/template/combine/a.html".
                temp = temp.Replace("/template/", "/template/combine/")
                Dim Body_str As String = Zenvanex.Web.Common.ReadFile(temp)
                Dim Title_str As String = ""
                Meta_str = Zenvanex.BLL.Script.Provider.Scripts.GetMeta(tempName)
                Title_str = Zenvanex.BLL.Script.Provider.Scripts.GetTitle(tempName)
                Css_str = Zenvanex.BLL.Script.Provider.Scripts.GetCSS(tempName)
                Script_str = Zenvanex.BLL.Script.Provider.Scripts.GetScript(tempName)
                Dim sb As New StringBuilder(2000)
                ' The body is inserted last, so any "$Title", "$CSS" or "$Script" text inside it
                ' is left for Velocity rather than replaced here.
                sb.Append(Base_str.Replace("$Meta", Meta_str).ToString)
                sb = sb.Replace("$Title", Title_str)
                sb = sb.Replace("$CSS", Css_str)
                sb = sb.Replace("$Script", Script_str)
                sb = sb.Replace("$Content", Body_str)
                ' Turns stored &gt; and &lt; entities back into markup across the whole combined
                ' page.
                sb = sb.Replace("&gt;", ">").Replace("&lt;", "<")
                ' E.g. tempName "index" writes "/template/combine/base_index.html".
                temp = "/template/combine/base_" + tempName + ".html"
                ' The combined page is written to disk because Velocity loads templates through
                ' the file loader.
                SyncLock _CombineLock
                Zenvanex.Web.Common.SaveFile(sb.ToString, temp)
                Dim combinedTemplate As Template = Velocity.GetTemplate(temp, "utf-8")
                If Not combinedTemplate Is Nothing Then
                    ' Once Velocity has parsed the file, it is no longer needed, so it is removed
                    ' unless debugging.
                    If Not _Debug Then
                        Zenvanex.Web.Common.DeleteFile(temp)
                    End If
                    Return combinedTemplate
                End If
                End SyncLock

        End Select
        Return Nothing
    End Function
    Private Function IsSysetmTag(ByVal val As BLL.Tag.TagIsSys) As Boolean
        If val = BLL.Tag.TagIsSys.Yes Then
            Return True
        Else
            Return False
        End If
    End Function

End Class

End Namespace
