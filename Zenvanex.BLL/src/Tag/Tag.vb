' Maps DT_Tag rows to Tag objects and answers tag queries by template. Tag is one row of eight
' columns, and each setter flags its column index through Updated. Tags keeps one current Tag as
' its Data and builds where lists for lookups by template, name checks and deletes. Rows with
' TempID 0 are returned alongside every template's own tags. Type 0 gets special tests in the name
' checks and in deletes.
Imports ZenvaNex.Common
Imports ZenvaNex.Plugins.Service
Imports ZenvaNex.Plugins.Service.Enum
Imports ZenvaNex.Security


Namespace Tag
    Public Class Tag : Inherits DAL.DataBase
        Implements ITag

        ''' <summary>
        ''' Eight columns, matching DataAttribute indices 0 to 7 on the properties below.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 8
            End Get
        End Property

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_Tag"
            End Get
        End Property
        Private _ID As Integer
        Private _Name As String
        Private _Type As Integer
        Private _TempID As Integer
        Private _IsSys As Boolean
        Private _TSql As String
        ''' <summary>
        ''' Both timestamps default to construction time. Nothing here refreshes UpdateTime when a
        ''' property changes, so callers set it.
        ''' </summary>
        Private _CreateTime As DateTime = DateTime.Now
        Private _UpdateTime As DateTime = DateTime.Now

        <DAL.ComponentModel.DataAttribute(1, DAL.ComponentModel.DataType.[String])> _
        <ComponentModel.EditAttribute(True, "创建时间", True, ComponentModel.EditTagType.Hidden, False)> _
        Public Property CreateTime() As DateTime Implements ITag.CreateTime
            Get
                Return _CreateTime
            End Get
            Set(ByVal value As DateTime)
                _CreateTime = value
                Updated(1)
            End Set
        End Property

        <ComponentModel.EditAttribute(True, "标签ID", True, ComponentModel.EditTagType.Hidden, False)> _
        <DAL.ComponentModel.DataAttribute(0, DAL.ComponentModel.DataType.[Int])> _
        Public Property ID() As Integer Implements ITag.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
                Updated(0)
            End Set
        End Property

        <DAL.ComponentModel.DataAttribute(2, DAL.ComponentModel.DataType.[String])> _
        <ComponentModel.EditAttribute(True, "是否系统", True, ComponentModel.EditTagType.Hidden, False)> _
        Public Property IsSys() As Boolean Implements ITag.IsSys
            Get
                Return _IsSys
            End Get
            Set(ByVal value As Boolean)
                _IsSys = value
                Updated(2)
            End Set
        End Property

        <ComponentModel.EditAttribute(True, "标签名称", True, ComponentModel.EditTagType.Hidden, False)> _
        <DAL.ComponentModel.DataAttribute(3, DAL.ComponentModel.DataType.[String])> _
        Public Property Name() As String Implements ITag.Name
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
                Updated(3)
            End Set
        End Property
        <DAL.ComponentModel.DataAttribute(4, DAL.ComponentModel.DataType.[String])> _
        <ComponentModel.EditAttribute(True, "模板编号", True, ComponentModel.EditTagType.Hidden, False)> _
        Public Property TempID() As Integer Implements ITag.TempID
            Get
                Return _TempID
            End Get
            Set(ByVal value As Integer)
                _TempID = value
                Updated(4)
            End Set
        End Property

        <ComponentModel.EditAttribute(True, "创建时间", True, ComponentModel.EditTagType.Hidden, False)> _
        <DAL.ComponentModel.DataAttribute(5, DAL.ComponentModel.DataType.[String])> _
        Public Property TSql() As String Implements ITag.TSql
            Get
                Return _TSql
            End Get
            Set(ByVal value As String)
                _TSql = value
                Updated(5)
            End Set
        End Property

        <DAL.ComponentModel.DataAttribute(6, DAL.ComponentModel.DataType.[String])> _
        <ComponentModel.EditAttribute(True, "查询语句", True, ComponentModel.EditTagType.Hidden, False)> _
        Public Property Type() As TagType Implements ITag.Type
            Get
                ' _Type is stored as Integer, so the TagType value goes through an implicit
                ' conversion on both get and set.
                Return _Type
            End Get
            Set(ByVal value As TagType)
                _Type = value
                Updated(6)
            End Set
        End Property

        <DAL.ComponentModel.DataAttribute(7, DAL.ComponentModel.DataType.[String])> _
        <ComponentModel.EditAttribute(True, "更新时间", True, ComponentModel.EditTagType.Hidden, False)> _
        Public Property UpdateTime() As DateTime Implements ITag.UpdateTime
            Get
                Return _UpdateTime
            End Get
            Set(ByVal value As DateTime)
                _UpdateTime = value
                Updated(7)
            End Set
        End Property

    End Class

    Public Class Tags
        Inherits DAL.InstancesBase


        Private _tag As Tag

        Public Overrides Property Data() As DAL.IData
            Get
                If _tag Is Nothing Then
                    _tag = New Tag
                End If
                Return _tag
            End Get
            Set(ByVal value As DAL.IData)
                _tag = CType(value, Tag)
            End Set
        End Property


        Public Overrides Sub WriteLog(ByVal idate As DAL.IData, ByVal type As DAL.LogType, Optional ByVal where As String = "")
            Zenvanex.BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub

        ''' <summary>
        ''' 获取标签通过模板名称
        ''' </summary>
        Public Function GetTagByTemplateName(ByVal tempName As String, ByVal Optional isSysTemp As Boolean = True) As DataTable
            ' Val turns the returned ID text into a number and gives 0 for empty or non-numeric
            ' text. In that case both tests below reduce to TempID = 0, and only the rows with
            ' TempID 0 are selected.
            Dim tempID As Integer = Val(Zenvanex.BLL.Template.Provider.Templates.GetIDByName(tempName))

            Dim al As New ArrayList
            ' The list reads TempID = tempID OR TempID = 0. Example: template 7 returns the rows
            ' with TempID 7 and the rows with TempID 0.
            Dim p As New DAL.SqlWhereParam("TempID", tempID, DAL.SqlWhereType.Equal, DAL.LogicType.None)
            al.Add(p)

            p = New DAL.SqlWhereParam("TempID", 0, DAL.SqlWhereType.Equal, DAL.LogicType.Or)
            al.Add(p)
            ' A fresh Tag replaces the current one before the select runs.
            _tag = Provider.NewTag()
            Data = _tag
            Return SelectsInstance(al, "")
        End Function
        ''' <summary>
        ''' 通过TSQL获取数据
        ''' </summary>
        Public Function GetDTByTSql(ByVal tsql As String) As DataTable
            ' Passes the statement text unchanged to ExceSql and returns its table; no where list
            ' is built.
            Return ExceSql(tsql)
        End Function
        ''' <summary>
        ''' 是否存在
        ''' </summary>
        Public Function ExistByName(ByVal Name As String, ByVal tempID As String, ByVal Optional rejectID As String = "") As Boolean
            ' Counts the rows with this Name under tempID and returns True when at least one
            ' exists.
            Dim al As New ArrayList
            Dim p As New DAL.SqlWhereParam("Name", Name, DAL.SqlWhereType.Equal, DAL.LogicType.None)
            al.Add(p)
            p = New DAL.SqlWhereParam("TempID", tempID, DAL.SqlWhereType.Equal, DAL.LogicType.And)
            al.Add(p)
            ' Only when rejectID is given are two more tests added: Type against 0 and ID against
            ' rejectID, both with SqlWhereType.lg and joined by And.
            If Not Zenvanex.String.IsNullOrEmpty(rejectID) Then
                p = New DAL.SqlWhereParam("Type", 0, DAL.SqlWhereType.lg, DAL.LogicType.And)
                al.Add(p)
                p = New DAL.SqlWhereParam("ID", rejectID, DAL.SqlWhereType.lg, DAL.LogicType.And)
                al.Add(p)
            End If

            Return GetCount(al) > 0
        End Function

        ''' <summary>
        ''' Returns True when a row exists with this Name and with both Type and TempID equal to 0.
        ''' </summary>
        Public Function ExistSystemByName(ByVal Name As String) As Boolean
            Dim al As New ArrayList
            Dim p As New DAL.SqlWhereParam("Name", Name, DAL.SqlWhereType.Equal, DAL.LogicType.None)
            al.Add(p)
            p = New DAL.SqlWhereParam("Type", 0, DAL.SqlWhereType.Equal, DAL.LogicType.And)
            al.Add(p)
            p = New DAL.SqlWhereParam("TempID", 0, DAL.SqlWhereType.Equal, DAL.LogicType.And)
            al.Add(p)
            Return GetCount(al) > 0
        End Function


        ''' <summary>
        ''' Appends a Type test against 0 with SqlWhereType.lg to the caller's list before deleting,
        ''' so the passed ArrayList still holds the extra entry afterwards. Returns True when the
        ''' base delete reports a nonzero result.
        ''' </summary>
        Public Overridable Overloads Function DeletesIntance(ByVal wherelist As ArrayList) As Boolean

            ' The connective is And only when the list already has entries. An empty list gets
            ' None, because the first condition has nothing to join. IIf returns Object, so CInt
            ' converts the chosen LogicType.
            Dim p As New DAL.SqlWhereParam("Type", 0, DAL.SqlWhereType.lg, CInt(IIf(wherelist.Count > 0, DAL.LogicType.And, DAL.LogicType.None)))
            wherelist.Add(p)
            Return MyBase.DeletesIntance(wherelist, True) <> 0
        End Function
    End Class


End Namespace
