' Maps rows of the DT_Script table to Script objects and turns the rows for one template into page
' markup. Script holds one row, and each property setter stores its value and then calls Updated
' with the same column index as its DataAttribute. Scripts keeps a single current Script as its
' Data. Its four readers build the same where list and differ only in the ScriptType they select
' and in how each row's Val is joined or wrapped. When no row matches, each reader returns an
' empty string.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Imports System.Collections
Imports System.Text


Namespace Script
    Public Class Script
        Inherits Zenvanex.DAL.DataBase
        Implements IScript

        Private _ID As Integer

        ''' <summary>
        ''' Six columns, matching the DataAttribute indices 0 to 5 on the properties below; keep
        ''' this count in step with those indices when a persisted property is added.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 6
            End Get
        End Property

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_Script"
            End Get
        End Property
        ''' <summary>
        ''' Defaults to the moment the object is built, so a new row carries its creation time
        ''' unless the setter is called.
        ''' </summary>
        Private _CreationDate As DateTime = DateTime.Now
        <DataAttribute(0, Zenvanex.DAL.ComponentModel.DataType.[Int])> _
        <EditAttribute(True, "ID", True, EditTagType.Hidden, False)> _
        Public Property ID() As Integer Implements IScript.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
                ' Flags column 0 as changed. Each setter below flags its own DataAttribute index
                ' the same way, so assigning a backing field directly skips the flag.
                Updated(0)
            End Set
        End Property

        <DataAttribute(1, Zenvanex.DAL.ComponentModel.DataType.[String])> _
        <EditAttribute(True, "创建时间", True, EditTagType.Hidden, False)> _
        Public Property CreationDate() As DateTime Implements IScript.CreationDate
            Get
                Return _CreationDate
            End Get
            Set(ByVal value As DateTime)
                _CreationDate = value
                Updated(1)
            End Set
        End Property

        Private _Num As Integer
        ''' <summary>
        ''' Num is declared third but carries index 5, and its setter also passes 5. The index in
        ''' the attribute and the argument to Updated must stay equal.
        ''' </summary>
        <EditAttribute(True, "排序号", True, EditTagType.Hidden, False)> _
        <DataAttribute(5, Zenvanex.DAL.ComponentModel.DataType.[String])> _
        Public Property Num() As Integer Implements IScript.Num
            Get
                Return _Num
            End Get
            Set(ByVal value As Integer)
                _Num = value
                Updated(5)
            End Set
        End Property

        Private _TempName As String
        <EditAttribute(True, "模板名称", True, EditTagType.Hidden, False)> _
        <DataAttribute(2, Zenvanex.DAL.ComponentModel.DataType.[String])> _
        Public Property TempName() As String Implements IScript.TempName
            Get
                Return _TempName
            End Get
            Set(ByVal value As String)
                _TempName = value
                Updated(2)
            End Set
        End Property
        Private _Type As Integer
        <EditAttribute(True, "类型", True, EditTagType.Hidden, False)> _
        <DataAttribute(3, Zenvanex.DAL.ComponentModel.DataType.[String])> _
        Public Property Type() As Integer Implements IScript.Type
            Get
                Return _Type
            End Get
            Set(ByVal value As Integer)
                _Type = value
                Updated(3)
            End Set
        End Property
        Private _Val As String
        <DataAttribute(4, Zenvanex.DAL.ComponentModel.DataType.[String])> _
        <EditAttribute(True, "数据值", True, EditTagType.Hidden, False)> _
        Public Property Val() As String Implements IScript.Val
            Get
                Return _Val
            End Get
            Set(ByVal value As String)
                _Val = value
                Updated(4)
            End Set
        End Property

    End Class


    Public Class Scripts
        Inherits Zenvanex.DAL.InstancesBase

        ''' <summary>
        ''' The current row for the base class. It is created on the first read of Data, so Data
        ''' never returns Nothing.
        ''' </summary>
        Private Script As Script

        Public Overrides Property Data() As IData
            Get
                If Script Is Nothing Then
                    Script = New Script()
                End If
                Return Script
            End Get
            Set(ByVal value As IData)
                ' CType throws InvalidCastException for any IData that is not a Script. Assigning
                ' Nothing clears the field, and the next read of Data builds a fresh Script.
                Script = CType(value, Script)
            End Set
        End Property


        ''' <summary>
        ''' Passes the record, log type and where text unchanged to the shared Log provider.
        ''' </summary>
        Public Overrides Sub WriteLog(idate As Zenvanex.DAL.IData, type As Zenvanex.DAL.LogType, Optional where As String = "")
            Zenvanex.BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub

        ''' <summary>
        ''' Collects the Meta rows for tempName together with the rows whose TempName is empty,
        ''' which match for every template name, and puts a CRLF after each Val.
        ''' </summary>
        Public Function GetMeta(ByVal tempName As String) As String

            Dim al As New ArrayList
            ' The Bracket0 and Bracket1 entries wrap the two TempName tests, so the list reads
            ' (TempName = tempName OR TempName = '') AND Type = Meta. Without them, the Type test
            ' would not apply to both TempName cases.
            Dim p As New Zenvanex.DAL.SqlWhereParam("", "", Zenvanex.DAL.SqlWhereType.Bracket0, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("TempName", tempName, Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("TempName", "", Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.Or)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("", "", Zenvanex.DAL.SqlWhereType.Bracket1, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("Type", Zenvanex.BLL.Script.ScriptType.Meta, Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.And)
            al.Add(p)
            ' The second argument lists TempName,[Type],Num. Read as an ascending sort, the shared
            ' rows with an empty TempName come before the template's own rows, and Num orders rows
            ' within each group.
            Dim dt As DataTable = SelectsInstance(al, "TempName,[Type],Num ")
            ' 500 is only the starting capacity; the builder grows as needed.
            Dim sb As New StringBuilder(500)
            For Each dr As DataRow In dt.Rows
                ' Example: rows with Val 'a' and 'b' give 'a' CRLF 'b' CRLF.
                sb.Append(dr("Val").ToString & vbCrLf)
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Uses the same selection as GetMeta, but for Title rows, and joins the values with no
        ''' separator. For example, rows 'Home' and ' - Site' give 'Home - Site'.
        ''' </summary>
        Public Function GetTitle(ByVal tempName As String) As String

            Dim al As New ArrayList
            Dim p As New Zenvanex.DAL.SqlWhereParam("", "", Zenvanex.DAL.SqlWhereType.Bracket0, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("TempName", tempName, Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("TempName", "", Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.Or)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("", "", Zenvanex.DAL.SqlWhereType.Bracket1, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("Type", Zenvanex.BLL.Script.ScriptType.Title, Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.And)
            al.Add(p)

            Dim dt As DataTable = SelectsInstance(al, "TempName,[Type],Num ")
            Dim sb As New StringBuilder(500)
            For Each dr As DataRow In dt.Rows
                sb.Append(dr("Val").ToString)
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Uses the same selection for CSS rows. As in GetMeta, a CRLF follows each Val.
        ''' </summary>
        Public Function GetCSS(ByVal tempName As String) As String

            Dim al As New ArrayList
            Dim p As New Zenvanex.DAL.SqlWhereParam("", "", Zenvanex.DAL.SqlWhereType.Bracket0, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("TempName", tempName, Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("TempName", "", Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.Or)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("", "", Zenvanex.DAL.SqlWhereType.Bracket1, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("Type", Zenvanex.BLL.Script.ScriptType.CSS, Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.And)
            al.Add(p)

            Dim dt As DataTable = SelectsInstance(al, "TempName,[Type],Num ")
            Dim sb As New StringBuilder(500)
            For Each dr As DataRow In dt.Rows
                sb.Append(dr("Val").ToString + vbCrLf)
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Uses the same selection for Script rows. Each Val is taken as a script source and
        ''' wrapped in its own script element.
        ''' </summary>
        Public Function GetScript(ByVal tempName As String) As String

            Dim al As New ArrayList
            Dim p As New Zenvanex.DAL.SqlWhereParam("", "", Zenvanex.DAL.SqlWhereType.Bracket0, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("TempName", tempName, Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("TempName", "", Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.Or)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("", "", Zenvanex.DAL.SqlWhereType.Bracket1, DAL.LogicType.None)
            al.Add(p)

            p = New Zenvanex.DAL.SqlWhereParam("Type", Zenvanex.BLL.Script.ScriptType.Script, Zenvanex.DAL.SqlWhereType.Equal, DAL.LogicType.And)
            al.Add(p)
            Dim dt As DataTable = SelectsInstance(al, "TempName,[Type],Num ")
            Dim sb As New StringBuilder(500)
            For Each dr As DataRow In dt.Rows
                sb.Append("<script src='")
                sb.Append(dr("Val").ToString)
                ' Example: Val /js/a.js yields <script src='/js/a.js'
                ' type='text/javascript'></script> followed by CRLF.
                sb.Append("' type='text/javascript'></script>" & vbCrLf)
            Next
            Return sb.ToString
        End Function

    End Class

End Namespace
