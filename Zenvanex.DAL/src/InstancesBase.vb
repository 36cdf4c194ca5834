Imports System.ComponentModel

''' <summary>
''' Base of every service: the CRUD, list and paging jobs on the current record Data, through sqlOp.
''' </summary>
Public MustInherit Class InstancesBase
    Implements IInstances, IWriteLog

    ''' <summary>
    ''' Each service object gets its own SqlOperation; subclasses also call it directly, as Users
    ''' does with sqlOp.SelectSingle.
    ''' </summary>
    Protected sqlOp As ISqlOperation = New SqlOperation

    ''' <summary>
    ''' The current record every instance method works on.
    ''' </summary>
    Public MustOverride Property Data() As IData

    ''' <summary>
    ''' Called only after a write reports at least one affected row, and for updates and deletes
    ''' only when isWriteLog is True.
    ''' </summary>
    Public MustOverride Sub WriteLog(ByVal idate As IData, ByVal type As LogType, Optional ByVal where As String = "") Implements IWriteLog.WriteLog

#Region "create update delete"

    ''' <summary>
    ''' The insert always logs on success; unlike the other writes, it has no isWriteLog switch.
    ''' </summary>
    Public Overridable Function CreateInstance() As Boolean Implements IInstances.CreateInstance
        Dim b As Boolean = sqlOp.Insert(Data) > 0
        If b Then WriteLog(Data, LogType.Insert)
        Return b
    End Function

    ''' <summary>
    ''' Saves Data through sqlOp.Update and returns True when at least one row was affected.
    ''' </summary>
    Public Function UpdateInstance(Optional ByVal isWriteLog As Boolean = True) As Boolean Implements IInstances.UpdateInstance
        Dim b As Boolean = sqlOp.Update(Data) > 0
        If b AndAlso isWriteLog Then WriteLog(Data, LogType.Update)
        Return b
    End Function

    Public Function UpdatesInstance(ByVal wherelist As ArrayList, Optional ByVal isWriteLog As Boolean = True) As Integer Implements IInstances.UpdatesInstance
        Dim n As Integer = sqlOp.Updates(Data, wherelist)
        ' The log entry carries the same where clause text that chose the rows, so the entry
        ' records which rows were changed.
        If n > 0 AndAlso isWriteLog Then WriteLog(Data, LogType.Update, SqlParams.GetWhereClause(wherelist))
        Return n
    End Function

    Public Function DeleteInstance(Optional ByVal isWriteLog As Boolean = True) As Boolean Implements IInstances.DeleteInstance
        Dim b As Boolean = sqlOp.Delete(Data) > 0
        If b AndAlso isWriteLog Then WriteLog(Data, LogType.Delete)
        Return b
    End Function

    ''' <summary>
    ''' An empty list deletes nothing (the DAL would empty the table).
    ''' </summary>
    Public Function DeletesIntance(ByVal wherelist As ArrayList, Optional ByVal isWriteLog As Boolean = True) As Integer Implements IInstances.DeletesIntance
        If wherelist Is Nothing OrElse wherelist.Count = 0 Then Return 0
        Dim n As Integer = sqlOp.Deletes(Data, wherelist)
        ' The delete log entry records the where clause text, the same way the bulk update does.
        If n > 0 AndAlso isWriteLog Then WriteLog(Data, LogType.Delete, SqlParams.GetWhereClause(wherelist))
        Return n
    End Function

#End Region

#Region "select"

    Public Function SelectAllInstance() As DataTable Implements IInstances.SelectAllInstance
        Return sqlOp.SelectAll(Data)
    End Function

    Public Function SelectsInstance(ByVal wherelist As ArrayList, Optional ByVal order As String = "") As DataTable Implements IInstances.SelectsInstance
        Return sqlOp.Selects(Data, wherelist, 0, order)
    End Function

    ''' <summary>
    ''' Loads the row with Data's key values into Data itself.
    ''' </summary>
    Public Function SelectSingleInstance() As Boolean Implements IInstances.SelectSingleInstance
        ' Returns False when no row has those key values; callers such as Users.GetUserByName turn
        ' that into Nothing.
        Return sqlOp.SelectSingle(Data, True)
    End Function

    ''' <summary>
    ''' Passing Nothing as the where list selects from the whole table, limited to top rows.
    ''' </summary>
    Public Function SelectTop(ByVal top As Integer, Optional ByVal order As String = "") As DataTable Implements IInstances.SelectTop
        Return sqlOp.Selects(Data, Nothing, top, order)
    End Function

    Public Function SelectTop(ByVal top As Integer, ByVal wherelist As ArrayList, Optional ByVal order As String = "") As DataTable Implements IInstances.SelectTop
        Return sqlOp.Selects(Data, wherelist, top, order)
    End Function

    ''' <summary>
    ''' First column of the first row, or "" when there is no row or it is NULL.
    ''' </summary>
    Public Function ScalarFieldValue(ByVal wherelist As ArrayList, ByVal fieldName As String, Optional ByVal order As String = "") As Object Implements IInstances.ScalarFieldValue
        ' Example: a Name lookup on templates builds SELECT TOP 1 [FileUrl] FROM [table] WHERE ...
        ' with the clause from WhereText. The third argument is an ORDER BY fragment, not a
        ' default value, so callers passing "" get no ordering and, with several matches,
        ' whichever row the database returns first.
        Dim sql As String = "SELECT TOP 1 " & SqlParams.InsertBrackets(fieldName) & " FROM " & SqlParams.InsertBrackets(Data.TableName) & WhereText(wherelist)
        If order <> "" Then sql &= " ORDER BY " & order
        Dim dt As DataTable = sqlOp.ExecDataTable(sql)
        ' Returning "" instead of DBNull lets callers use ToString and compare with "" to mean not
        ' found.
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return ""
        Return dt.Rows(0)(0)
    End Function

    Public Function ExceSql(ByVal sql As String) As DataTable Implements IInstances.ExceSql
        Return sqlOp.ExecDataTable(sql)
    End Function

#End Region

#Region "count and paging"

    Public Function GetCount(Optional ByVal wherelist As ArrayList = Nothing) As Integer
        ' Uses the same WhereText as the selects, so a count matches the rows a paged query can
        ' return.
        Return CInt(sqlOp.ExecScalar("SELECT COUNT(*) FROM " & SqlParams.InsertBrackets(Data.TableName) & WhereText(wherelist), CommandType.Text))
    End Function

    ''' <summary>
    ''' Number of pages of pageSize rows.
    ''' </summary>
    Public Function GetPageCount(ByVal pageSize As Integer, Optional ByVal wherelist As ArrayList = Nothing) As Integer
        ' Example: 45 rows with pageSize 10 gives 4.5, rounded up to 5 pages; pageSize must be
        ' above zero.
        Return CInt(Math.Ceiling(GetCount(wherelist) / pageSize))
    End Function

    ''' <summary>
    ''' Every paging overload ends in GetPage, which does the counting and numbering.
    ''' </summary>
    Public Function GetPageInstance(ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer, Optional ByVal order As String = "") As DataTable Implements IInstances.GetPageInstance
        Return GetPageInstanceByWhereList(pageIndex, pageSize, pageCount, Nothing, order)
    End Function

    Public Function GetPageInstance(ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer, ByVal wherelist As ArrayList, Optional ByVal order As String = "") As DataTable Implements IInstances.GetPageInstance
        Return GetPageInstanceByWhereList(pageIndex, pageSize, pageCount, wherelist, order)
    End Function

    Public Function GetPageInstance(ByVal sql As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer) As DataTable Implements IInstances.GetPageInstance
        Return GetPageInstanceBySql(sql, pageIndex, pageSize, pageCount)
    End Function

    ''' <summary>
    ''' Page pageIndex (from 1) of the rows matching wherelist in the order given (a raw ORDER BY
    ''' fragment, may be empty); pageCount returns the number of pages.
    ''' </summary>
    Public Function GetPageInstanceByWhereList(ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer, ByVal wherelist As ArrayList, Optional ByVal order As String = "") As DataTable
        ' The table select becomes a subquery in GetPage, which counts it and numbers its rows.
        Return GetPage("SELECT * FROM " & SqlParams.InsertBrackets(Data.TableName) & WhereText(wherelist), pageIndex, pageSize, pageCount, order)
    End Function

    Public Function GetPageInstanceBySql(ByVal sql As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer) As DataTable
        ' No order is passed, so rows are numbered by the key columns of Data's type.
        Return GetPage(sql, pageIndex, pageSize, pageCount, "")
    End Function

    Private Function GetPage(ByVal sql As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer, ByVal order As String) As DataTable
        ' A page index below 1 is read as the first page.
        If pageIndex < 1 Then pageIndex = 1
        ' The count wraps the whole query, so a joined or filtered SQL string is counted exactly
        ' as it is paged.
        pageCount = CInt(Math.Ceiling(CInt(sqlOp.ExecScalar("SELECT COUNT(*) FROM (" & sql & ") t", CommandType.Text)) / pageSize))
        ' No column named: order by the keys (or nothing) in the direction given, if any.
        Dim by As String = order.Trim
        ' Example: with one key property mapped to ID, an order of "desc" becomes "[ID] desc", and
        ' an empty order becomes "[ID] ".
        If by = "" OrElse by.ToUpper = "ASC" OrElse by.ToUpper = "DESC" Then by = KeyColumns() & " " & by
        ' Example: pageIndex 3 and pageSize 10 keep rows numbered 21 to 30, returned in that
        ' numbered order.
        Dim dt As DataTable = sqlOp.ExecDataTable("SELECT * FROM (SELECT t.*, ROW_NUMBER() OVER(ORDER BY " & by & ") AS PageRowIndex FROM (" & sql & ") t) p WHERE PageRowIndex BETWEEN " & ((pageIndex - 1) * pageSize + 1) & " AND " & (pageIndex * pageSize) & " ORDER BY PageRowIndex")
        ' The helper column is dropped, so callers get only the columns of the source query.
        dt.Columns.Remove("PageRowIndex")
        Return dt
    End Function

    Private Function KeyColumns() As String
        Dim keys As String = ""
        ' Reads the Data attributes of the current record's properties; any role other than Field
        ' counts as a key.
        For Each item As System.ComponentModel.PropertyDescriptor In TypeDescriptor.GetProperties(Data)
            Dim dataAttr As ComponentModel.DataAttribute = PropertyDescriptor.DataAttribute(item)
            If Not dataAttr.IsEmpty AndAlso dataAttr.FieldType <> ComponentModel.DataType.Field Then
                ' A Name on the attribute replaces the property name, the same mapping used for
                ' columns.
                keys &= IIf(keys = "", "", ",") & SqlParams.InsertBrackets(IIf(String.IsNullOrEmpty(dataAttr.Name), item.Name, dataAttr.Name))
            End If
        Next
        ' ROW_NUMBER needs an ORDER BY, so a type with no key columns gets a constant order and
        ' the row order is then left to the database.
        Return IIf(keys = "", "(SELECT NULL)", keys)
    End Function

    Private Shared Function WhereText(ByVal wherelist As ArrayList) As String
        Dim where As String = SqlParams.GetWhereClause(wherelist)
        ' The leading space lets the result be appended straight after the table name; an empty
        ' clause adds nothing, so the whole table is used.
        Return IIf(where = "", "", " WHERE " & where)
    End Function

#End Region

End Class
