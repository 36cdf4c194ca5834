' Looks up and checks template rows, using the shared single-record state that the InstancesBase
' base class keeps in Data. Each query first puts a Template into Data, either through the
' overridden property or the private field behind it, and then calls a base helper that works on
' that record. Some methods use this instance's own state. Others go through the Templates
' instance returned by Provider, so a call can change state outside this object. Name lookups
' return an empty string when nothing matches, and GetTemplateByName relies on that.
Imports System
Imports System.Collections
Imports Zenvanex.DAL

Namespace Template

    Public Class Templates
        Inherits Zenvanex.DAL.InstancesBase

        ''' <summary>
        ''' Backs the Data property. Several methods replace it before they query, so it holds
        ''' whatever the most recent call left behind.
        ''' </summary>
        Private template As Template

        ''' <summary>
        ''' Sends log entries for this collection to the shared Log provider, so template changes
        ''' are logged in the same place as users and user data.
        ''' </summary>
        Public Overrides Sub WriteLog(ByVal idate As Zenvanex.DAL.IData, ByVal type As LogType, Optional ByVal where As String = "")

            Zenvanex.BLL.Log.Provider.Logs.Write(idate, type, where)

        End Sub

        Public Overrides Property Data() As Zenvanex.DAL.IData
            Get
                ' Created lazily, so Data is never Nothing when the base class reads it, even
                ' before any query.
                If template Is Nothing Then template = New Template

                Return template
            End Get
            Set(ByVal value As Zenvanex.DAL.IData)

                template = value

            End Set
        End Property
        ''' <summary>
        ''' 根据ID获取模板名称
        ''' </summary>
        Public Function GetTemplateNameByID(ByVal id As Integer) As String
            ' The key is set on a fresh record, and SelectSingleInstance then fills that same
            ' object. Its Name is returned whether or not a row was found.
            template = Provider.NewTemplate
            template.ID = id
            SelectSingleInstance()
            Return template.Name
        End Function
        ''' <summary>
        ''' 根据模板名获取路径
        ''' </summary>
        ''' <param name="name">模板名</param>
        Public Function GetFileUrlByName(ByVal name As String) As String
            Dim arrWhere As New ArrayList

            Dim whereParam As New SqlWhereParam("Name", name, SqlWhereType.Equals, LogicType.And)

            arrWhere.Add(whereParam)
            ' Puts a fresh Template into Data so the scalar query does not run against a record
            ' left by an earlier call. The same thing happens in GetIDByName.
            template = New Template
            Me.Data = template
            Return Me.ScalarFieldValue(arrWhere, "FileUrl", "").ToString
        End Function
        ''' <summary>
        ''' 根据name获取ID
        ''' </summary>
        ''' <param name="name">名称</param>
        ''' <returns>ID</returns>
        Public Function GetIDByName(ByVal name As String) As String

            Dim arrWhere As New ArrayList

            Dim whereParam As New SqlWhereParam("Name", name, SqlWhereType.Equals, LogicType.And)

            arrWhere.Add(whereParam)
            template = New Template
            Me.Data = template

            Return Me.ScalarFieldValue(arrWhere, "ID", "").ToString

        End Function
        ''' <summary>
        ''' 根据ID获取实体
        ''' </summary>
        ''' <param name="id">ID</param>
        Function GetTemplateByID(ByVal id As String) As Template

            Dim template As Template = Provider.NewTemplate
            template.ID = id

            ' Goes through the Templates instance held by Provider rather than this one. It
            ' returns that instance's Data on a hit and Nothing on a miss.
            Provider.Templates.Data = template
            If Provider.Templates.SelectSingleInstance Then
                Return Provider.Templates.Data
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' 获取非系统模板
        ''' </summary>
        Function GetNotSystemTemp() As DataTable
            Dim arrwhere As New ArrayList
            ' Keeps only rows whose Type is not 0. The empty second argument is passed to
            ' SelectsInstance unchanged.
            Dim whereparam As New SqlWhereParam("Type", 0, SqlWhereType.NotEquals, LogicType.None)
            arrwhere.Add(whereparam)

            Return Provider.Templates.SelectsInstance(arrwhere, "")
        End Function

        ''' <summary>
        ''' 根据name获取唯一的ID
        ''' </summary>
        ''' <param name="Name">模板名称</param>
        Public Function GetTemplateByName(ByVal Name As String) As Template

            ' When no row has this name, id is empty, so the template keeps its default ID and
            ' that is what gets selected. On a miss the blank template is still returned, never
            ' Nothing.
            Dim id As String = GetIDByName(Name)

            Dim template As Template = Provider.NewTemplate
            If id <> "" Then template.ID = id

            Provider.Templates.Data = template
            If Provider.Templates.SelectSingleInstance Then
                template = Provider.Templates.Data
            End If
            Return template
        End Function
        ''' <summary>
        ''' 根据模板名称查询是否已经存在
        ''' </summary>
        ''' <param name="Name">模板名称</param>
        Function ExistByName(ByVal Name As String) As Boolean

            Dim arrWhere As New ArrayList

            Dim whereParam As New SqlWhereParam("Name", Name, SqlWhereType.Equals, LogicType.None)

            arrWhere.Add(whereParam)

            ' True when one or more rows have exactly this Name, so duplicates count as existing.
            Return Me.GetCount(arrWhere) > 0
        End Function
        ''' <summary>
        ''' 根据文件、文件路径、ID验证是否存在
        ''' </summary>
        ''' <param name="Name">文件名</param>
        ''' <param name="Path">文件路径</param>
        ''' <param name="rejectID">ID</param>
        Function ExistByFileNameAndFilePath(ByVal Name As String, ByVal Path As String, Optional ByVal rejectID As String = "") As Boolean

            Dim arrWhere As New ArrayList

            Dim whereParam As New SqlWhereParam("FileName", Name, SqlWhereType.Equals, LogicType.None)

            arrWhere.Add(whereParam)
            whereParam = New SqlWhereParam("FilePath", Path, SqlWhereType.Equals, LogicType.And)
            arrWhere.Add(whereParam)
            ' With a rejectID, for example "7", the condition becomes FileName = Name And FilePath
            ' = Path And Type <> 0 And ID <> 7, so the record being edited does not count against
            ' itself. With no rejectID, only file name and path are compared.
            If Not ZenvaNex.String.IsNullOrEmpty(rejectID) Then
                whereParam = New SqlWhereParam("Type", 0, SqlWhereType.NotEquals, LogicType.And)
                arrWhere.Add(whereParam)
                whereParam = New SqlWhereParam("ID", rejectID, SqlWhereType.NotEquals, LogicType.And)
                arrWhere.Add(whereParam)
            End If
            Return Me.GetCount(arrWhere) > 0
        End Function
    End Class
End Namespace
