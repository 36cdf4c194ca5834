Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.Configuration
Imports System.ComponentModel
Imports ZenvaNex
Imports Zenvanex.DAL.ComponentModel
Imports System.Xml

''' <summary>
''' Wraps ADO.NET calls against one SQL Server connection string and builds insert, update, delete
''' and select statements for IData objects. The constructor resolves the connection string once,
''' and every Exec method later opens and closes its own SqlConnection with it. The object-based
''' members read each property's DataAttribute to decide whether it is a column, a key or skipped.
''' They pass the resulting SqlParams to GetSqlStatement and run the text through ExecNonQuery or
''' ExecDataTable, which log it via SaveLog first. The stored-procedure helpers copy SqlParams
''' entries of EXEC type into command parameters and write the values back after execution.
''' </summary>
Public Class SqlOperation

    Implements ISqlOperation

#Region " 初始化数据库连接 "

    ''' <summary>
    ''' Set only by the constructor through SetConnStr and read by every Exec and SP method, so all
    ''' calls on one instance share the same database.
    ''' </summary>
    Private _connectionString As String
    Public Sub New()
        ' ConnectionStrings.config in the application directory takes priority over the
        ' application's own configuration. When that file exists, the fallback below is never
        ' consulted, even if the file has no matching entry.
        Dim filePth As String = ZenvaNex.String.ToDirectoryString(My.Application.Info.DirectoryPath) & "ConnectionStrings.config"
        If System.IO.File.Exists(filePth) = True Then

            Dim xmldoc As New XmlDocument
            xmldoc.Load(filePth)
            Dim rootNode As XmlNode
            rootNode = xmldoc.SelectSingleNode("connectionStrings")
            ' Comment nodes and elements other than "add" are skipped, as are "add" elements
            ' lacking either attribute. The name is compared case-insensitively, and when several
            ' entries are named LocalSqlServer the last one wins because each match overwrites the
            ' field.
            For Each xn As XmlNode In rootNode.ChildNodes
                If xn.NodeType = XmlNodeType.Comment Then
                    Continue For
                End If
                If xn.Name.ToLower() = "add" Then
                    Dim name As XmlAttribute = xn.Attributes("name")
                    Dim connStr As XmlAttribute = xn.Attributes("connectionString")
                    If name Is Nothing OrElse connStr Is Nothing Then
                        Continue For
                    End If
                    Dim names As String = name.Value.ToLower()
                    If names = "LocalSqlServer".ToLower Then
                        SetConnStr(connStr.Value)
                    End If
                Else
                    Continue For
                End If
            Next
        Else

            ' Used only when the side file is absent, and reads the LocalSqlServer entry from the
            ' normal configuration system.
            SetConnStr(ConfigurationManager.ConnectionStrings("LocalSqlServer").ConnectionString)
        End If
        ' Construction fails here rather than at the first query when neither source produced a
        ' string.
        If ZenvaNex.String.IsNullOrEmpty(_connectionString) Then
            Throw New NullReferenceException("The SQL connection string is null! Please provide the SQL connection string!")
        End If

        ' Created here so the property setter below always has a list to compare against and
        ' clear.
        _whereParams = New ArrayList
    End Sub
    Public Sub SetConnStr(ByVal connstr)
        _connectionString = connstr
    End Sub

    Public ReadOnly Property ConnectionString() As String Implements ISqlOperation.ConnectionString
        Get
            Return _connectionString

        End Get
    End Property
#End Region

#Region "Members"
    Private _whereParams As ArrayList

    Public Property whereParams() As ArrayList Implements ISqlOperation.whereParams
        Get
            Return _whereParams
        End Get
        Set(ByVal value As ArrayList)
            ' Assigning a different list empties the previous one in place, so any caller still
            ' holding the old ArrayList sees it cleared; assigning the same instance leaves its
            ' contents intact.
            If value IsNot _whereParams Then _whereParams.Clear()
            _whereParams = value
        End Set
    End Property

#End Region

#Region "执行表返回"
    ''' <summary>
    ''' 执行表返回
    ''' </summary>
    ''' <param name="inSqlStr">要执行的SQL语句</param>
    ''' <returns>返回结果数表</returns>
    ''' <remarks></remarks>
    Public Function ExecDataTable(ByVal inSqlStr As String, Optional ByVal inTableNum As Integer = 0, Optional ByVal cmdType As CommandType = CommandType.Text) As DataTable Implements ISqlOperation.ExecDataTable
        ' Logs the raw SQL before it runs, with an empty subfolder so the entry goes to Log.txt in
        ' the application root.
        SaveLog(inSqlStr, "")
        Using sqlconn As New SqlConnection(ConnectionString)
            Using cmd As New SqlCommand(inSqlStr, sqlconn)
                sqlconn.Open()
                cmd.CommandType = cmdType
                ' The reader is consumed and closed inside CDataTable, which also moves to result
                ' set inTableNum. For example, 1 returns the second SELECT of a batch.
                Dim reader As IDataReader = cmd.ExecuteReader
                ExecDataTable = CDataTable(reader, inTableNum)
                sqlconn.Close()
            End Using
        End Using
    End Function

#End Region

#Region "执行返回影响行数"
    ''' <summary>
    ''' 执行返回影响行数
    ''' </summary>
    ''' <param name="inSqlStr">要执行的SQL</param>
    ''' <returns>返回值为受影响的行数</returns>
    ''' <remarks></remarks>
    Public Function ExecNonQuery(ByVal inSqlStr As String, Optional ByVal cmdType As CommandType = CommandType.Text) As Integer Implements ISqlOperation.ExecNonQuery
        ' Same logging and connection-per-call pattern as ExecDataTable; the command text is
        ' passed through unchanged, so cmdType must match what inSqlStr contains.
        SaveLog(inSqlStr, "")
        Using sqlconn As New SqlConnection(_connectionString)
            Using cmd As New SqlCommand(inSqlStr, sqlconn)
                sqlconn.Open()
                cmd.CommandType = cmdType
                ' ADO.NET returns the affected row count for INSERT, UPDATE and DELETE, and -1 for
                ' statements that affect no rows, such as DDL.
                Dim inRowEffect As Integer = cmd.ExecuteNonQuery
                ExecNonQuery = inRowEffect
                sqlconn.Close()
            End Using
        End Using
    End Function

#End Region

#Region "执行单个返回"
    ''' <summary>
    ''' 执行单个返回
    ''' </summary>
    ''' <param name="inSqlStr">执行SQL的字符串</param>
    ''' <returns>返回结果集中的第一行第一列</returns>
    ''' <remarks></remarks>
    Public Function ExecScalar(ByVal inSqlStr As String, Optional ByVal cmdType As CommandType = CommandType.Text) As String Implements ISqlOperation.ExecScalar
        SaveLog(inSqlStr, "")
        Using sqlconn As New SqlConnection(_connectionString)
            Using cmd As New SqlCommand(inSqlStr, sqlconn)
                sqlconn.Open()
                cmd.CommandType = cmdType
                ' ExecuteScalar yields the first column of the first row, or Nothing when there
                ' are no rows.
                Dim inValue As Object = cmd.ExecuteScalar
                sqlconn.Close()
                ' No row becomes String.Empty, and a database NULL also becomes an empty string
                ' because DBNull.ToString returns "". Callers therefore cannot tell a missing row
                ' from a NULL value.
                If inValue Is Nothing Then
                    Return String.Empty
                Else
                    Return inValue.ToString()
                End If
            End Using
        End Using
    End Function

#End Region

#Region "获取返回值"
    ''' <summary>
    ''' 执行存储过程并获取返回值
    ''' </summary>
    ''' <param name="inSPName">存储过程名称</param>
    ''' <param name="inParameters">参数列表</param>
    ''' <returns>返回值</returns>
    ''' <remarks></remarks>
    Public Function SP_ReturnValue(ByVal inSPName As String, ByVal inParameters As SqlParams, Optional ByVal inParamIndex As Integer = -1) As Object
        Dim inValue As Object = Nothing
        Using sqlconn As New SqlConnection(_connectionString)
            Using cmd As New SqlCommand(inSPName, sqlconn)
                cmd.CommandType = CommandType.StoredProcedure
                ' Only SqlParams entries whose FunType is EXEC become procedure parameters; every
                ' other kind is ignored here.
                For Each obj In inParameters.Params
                    Dim Param As SqlParam = obj
                    If Param.FunType = SqlFunType.EXEC Then
                        cmd.Parameters.Add(New SqlParameter(Param.Name, Param.Value))
                    End If
                Next
                ' Added last, so with n EXEC parameters the return-value slot sits at index n,
                ' which is what ParamValueIndex defaults to.
                cmd.Parameters.Add(New SqlParameter("@ReturnValue", SqlDbType.Int) With {.Direction = ParameterDirection.ReturnValue})
                sqlconn.Open()
                cmd.ExecuteNonQuery()
                Dim ParamValueIndex As Integer = cmd.Parameters.Count - 1
                ' inParamIndex is honoured only in the range 0 to count-2. For example, with three
                ' EXEC parameters the count is 4 and the default index is 3, so inParamIndex 1
                ' reads parameter 1, while -1 or 3 and above fall back to the return value.
                If inParamIndex > -1 AndAlso inParamIndex < ParamValueIndex Then
                    ParamValueIndex = inParamIndex
                End If
                inValue = cmd.Parameters(ParamValueIndex).Value
                sqlconn.Close()
            End Using
        End Using
        Return inValue
    End Function

#End Region

#Region "获取传出参数值"
    ''' <summary>
    ''' 执行存储过程替换传出参数
    ''' </summary>
    ''' <param name="inSPName">存储过程名称</param>
    ''' <param name="inOutParameters">存出参数列表</param>
    ''' <returns>存储过程返回值</returns>
    ''' <remarks></remarks>
    Public Function SP_ReturnParams(ByVal inSPName As String, ByRef inOutParameters As SqlParams) As Integer
        ' The -1 is only a placeholder; a successful run overwrites it with ExecuteNonQuery's
        ' result, and a failing run throws instead of returning it.
        Dim ReturnValue As Integer = -1
        Using sqlconn As New SqlConnection(_connectionString)
            Using cmd As New SqlCommand(inSPName, sqlconn)
                cmd.CommandType = CommandType.StoredProcedure
                For Each obj In inOutParameters.Params
                    Dim Param As SqlParam = obj
                    If Param.FunType = SqlFunType.EXEC Then
                        ' Every EXEC entry is sent as InputOutput, so the procedure can both read
                        ' it and hand a value back through it.
                        cmd.Parameters.Add(New SqlParameter(Param.Name, Param.Value) With {.Direction = ParameterDirection.InputOutput})
                    End If
                Next
                sqlconn.Open()
                ReturnValue = cmd.ExecuteNonQuery

                ' Copies each command parameter's value back into the SqlParams entry at the same
                ' position, by index rather than by name. The caller's SqlParam objects are
                ' updated in place.
                Dim PCount As Integer = cmd.Parameters.Count - 1
                For i As Integer = 0 To PCount
                    Dim SqlP As SqlParam = inOutParameters.Params(i)
                    SqlP.SetVale(cmd.Parameters(i).Value)
                Next
                sqlconn.Close()
            End Using
        End Using
        Return ReturnValue
    End Function

#End Region
    ''' <summary>
    ''' Runs a stored procedure with input-only EXEC parameters, returns result set tableIndex as a
    ''' DataTable, and then copies the final parameter values back into inOutParameters by position.
    ''' </summary>
    Public Function SP_ReturnTable(ByVal inSPName As String, ByRef inOutParameters As SqlParams, Optional ByVal tableIndex As Integer = 0) As DataTable
        Dim table As DataTable
        Using sqlconn As New SqlConnection(_connectionString)
            Using cmd As New SqlCommand(inSPName, sqlconn)
                cmd.CommandType = CommandType.StoredProcedure
                For Each obj In inOutParameters.Params
                    Dim Param As SqlParam = obj
                    If Param.FunType = SqlFunType.EXEC Then
                        cmd.Parameters.Add(New SqlParameter(Param.Name, Param.Value))
                    End If
                Next
                sqlconn.Open()
                Dim reader As IDataReader = cmd.ExecuteReader
                ' CDataTable closes the reader before the loop below, and ADO.NET only fills
                ' output and return values once the reader is closed, so this order must stay.
                table = CDataTable(reader, tableIndex)
                Dim PCount As Integer = cmd.Parameters.Count - 1
                For i As Integer = 0 To PCount
                    Dim SqlP As SqlParam = inOutParameters.Params(i)
                    SqlP.SetVale(cmd.Parameters(i).Value)
                Next
                sqlconn.Close()
            End Using
        End Using
        Return table
    End Function

#Region "赋值函数"
    ''' <summary>
    ''' Builds a DataTable by hand from the reader's schema rather than with DataTable.Load, then
    ''' closes the reader, so callers must not use it afterwards.
    ''' </summary>
    Private Function CDataTable(ByRef oDataReader As IDataReader, Optional ByVal inTableNum As Integer = 0) As DataTable
        ' Advances past earlier result sets. For example, 2 calls NextResult twice, making the
        ' third result set current.
        If inTableNum <> 0 Then
            For i As Integer = 1 To inTableNum
                oDataReader.NextResult()
            Next
        End If
        Dim MyTable As New DataTable
        Dim MyTableSchema As DataTable = New DataTable
        MyTableSchema = oDataReader.GetSchemaTable()
        ' One column per schema row, using its ColumnName and .NET DataType. DataTable column
        ' names are unique ignoring case, so a result set with two columns of the same name makes
        ' Columns.Add throw.
        For i As Integer = 0 To MyTableSchema.Rows.Count - 1
            MyTable.Columns.Add(CStr(MyTableSchema.Rows(i).Item("ColumnName")), CType(MyTableSchema.Rows(i).Item("DataType"), Type))
        Next
        Do While oDataReader.Read()
            Dim MyRow As DataRow = MyTable.NewRow()
            For j As Integer = 0 To MyTableSchema.Rows.Count - 1
                ' Values are fetched by column name, so for repeated names in the reader the first
                ' matching column is read.
                MyRow.Item(j) = oDataReader.Item(CStr(MyTableSchema.Rows(j).Item("ColumnName")))
            Next
            MyTable.Rows.Add(MyRow)
        Loop
        oDataReader.Close()
        MyTableSchema.Rows.Clear()
        MyTableSchema.Dispose()
        Return MyTable
    End Function
#End Region


#Region "私有方法"
    ''' <summary>
    ''' Adds an equality condition on one key property, using LogicType.NULL for the first condition
    ''' and AND for every later one. For example, keys Id then Code give Id with NULL and Code
    ''' joined by AND.
    ''' </summary>
    Private Sub setWhereParams(ByVal name As String, ByVal item As System.ComponentModel.PropertyDescriptor, ByRef inSqlParams As SqlParams, ByVal idata As IData)
        Dim newWhereParam As SqlWhereParam
        If inSqlParams.WhereParams.Count > 0 Then
            newWhereParam = New SqlWhereParam(name, item.GetValue(idata), SqlWhereType.Equal, LogicType.AND)
            inSqlParams.AddWhereParam(newWhereParam)
        Else
            newWhereParam = New SqlWhereParam(name, item.GetValue(idata), SqlWhereType.Equal, LogicType.NULL)
            inSqlParams.AddWhereParam(newWhereParam)
        End If
    End Sub
#End Region

#Region "ISqlOperation 成员"


    Public Function Insert(ByVal idata As IData) As Integer Implements ISqlOperation.Insert

        Dim _sqlParams As New SqlParams
        ' Property descriptors are read from the runtime object, so properties of the concrete
        ' IData type are seen.
        Dim _props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(idata)

        _sqlParams.TableName = idata.TableName
        For Each item As System.ComponentModel.PropertyDescriptor In _props
            Dim dataAttr As DataAttribute
            dataAttr = PropertyDescriptor.DataAttribute(item)
            ' Properties without a DataAttribute are not columns. A DataAttribute with an empty
            ' Name maps to the property's own name, and the same rule repeats in every method
            ' below.
            If Not dataAttr.IsEmpty Then
                Dim dfname As String = dataAttr.Name
                If String.IsNullOrEmpty(dfname) Then
                    dfname = item.Name
                End If
                ' Plain fields and non-identity keys are inserted; IdentityKey properties are
                ' never part of the column list.
                If dataAttr.FieldType = DataType.Field OrElse dataAttr.FieldType = DataType.FieldKey Then
                    _sqlParams.Add(New SqlParam(dfname, item.GetValue(idata), SqlFunType.INSERT))
                End If
            End If
        Next

        Dim _sql As String = _sqlParams.GetSqlStatement(SqlOperationType.INSERT)
        Return ExecNonQuery(_sql)
    End Function

    Public Function Update(ByVal idata As IData) As Integer Implements ISqlOperation.Update

        Dim _sqlParams As New SqlParams
        Dim _props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(idata)
        ' Indexed by each field's DataAttribute.Index, so that index must lie within this array
        ' for every Field property.
        Dim _updatedFields As DataUpdatedType() = idata.UpdatedFields
        _sqlParams.TableName = idata.TableName
        For Each item As System.ComponentModel.PropertyDescriptor In _props
            Dim dataAttr As DataAttribute
            dataAttr = PropertyDescriptor.DataAttribute(item)
            If Not dataAttr.IsEmpty Then
                Dim dfname As String = dataAttr.Name
                If String.IsNullOrEmpty(dfname) Then
                    dfname = item.Name
                End If
                ' Keys become the WHERE clause and only fields flagged as changed go into SET. For
                ' example, a field with Index 2 is written only when UpdatedFields(2) is Updated,
                ' and any other DataType aborts the call.
                Select Case dataAttr.FieldType
                    Case DataType.IdentityKey, DataType.FieldKey
                        setWhereParams(dfname, item, _sqlParams, idata)
                    Case DataType.Field
                        If _updatedFields(dataAttr.Index) = DataUpdatedType.Updated Then
                            _sqlParams.Add(New SqlParam(dfname, item.GetValue(idata), SqlFunType.UPDATE))
                        End If
                    Case Else
                        Throw New NullReferenceException("Nodefined ComponentModel.DataType!")
                End Select
            End If
        Next

        Dim _sql As String = _sqlParams.GetSqlStatement(SqlOperationType.UPDATE)
        Return ExecNonQuery(_sql)
    End Function

    ''' <summary>
    ''' Like Update but the WHERE clause comes entirely from wherelist; key properties are neither
    ''' updated nor used as conditions.
    ''' </summary>
    Public Function Updates(ByVal idata As IData, ByVal wherelist As System.Collections.ArrayList) As Integer Implements ISqlOperation.Updates
        Dim _sqlParams As New SqlParams
        _sqlParams.TableName = idata.TableName
        Dim _props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(idata)
        Dim _updatedFields As DataUpdatedType() = idata.UpdatedFields
        For Each item As System.ComponentModel.PropertyDescriptor In _props
            Dim dataAttr As DataAttribute
            dataAttr = PropertyDescriptor.DataAttribute(item)
            If Not dataAttr.IsEmpty Then
                Dim dfname As String = dataAttr.Name
                If String.IsNullOrEmpty(dfname) Then
                    dfname = item.Name
                End If
                Select Case dataAttr.FieldType
                    ' Key properties are deliberately skipped here, so they can never appear in
                    ' the SET list.
                    Case DataType.IdentityKey, DataType.FieldKey
                    Case DataType.Field
                        If _updatedFields(dataAttr.Index) = DataUpdatedType.Updated Then
                            _sqlParams.Add(New SqlParam(dfname, item.GetValue(idata), SqlFunType.UPDATE))
                        End If
                    Case Else
                        Throw New NullReferenceException("Nodefined ComponentModel.DataType!")
                End Select
            End If
        Next
        ' Appended after the SET fields are gathered; the list is passed straight to SqlParams
        ' without checks, so its contents decide which rows change.
        _sqlParams.AddWhereParams(wherelist)
        Dim _sql As String = _sqlParams.GetSqlStatement(SqlOperationType.UPDATE)
        Return ExecNonQuery(_sql)
    End Function

    ''' <summary>
    ''' Deletes the rows matching every key property's current value, with the keys ANDed through
    ''' setWhereParams; non-key properties play no part.
    ''' </summary>
    Public Function Delete(ByVal idata As IData) As Integer Implements ISqlOperation.Delete
        Dim _sqlParams As New SqlParams
        Dim _props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(idata)
        _sqlParams.TableName = idata.TableName
        For Each item As System.ComponentModel.PropertyDescriptor In _props
            Dim dataAttr As DataAttribute
            dataAttr = PropertyDescriptor.DataAttribute(item)
            If Not dataAttr.IsEmpty Then
                Dim dfname As String = dataAttr.Name
                If String.IsNullOrEmpty(dfname) Then
                    dfname = item.Name
                End If
                If dataAttr.FieldType = DataType.FieldKey Or dataAttr.FieldType = DataType.IdentityKey Then
                    setWhereParams(dfname, item, _sqlParams, idata)
                End If
            End If
        Next

        Dim _sql As String = _sqlParams.GetSqlStatement(SqlOperationType.DELETE)
        Return ExecNonQuery(_sql)
    End Function

    ''' <summary>
    ''' Only the table name is read from idata, and its property values are ignored; the rows
    ''' removed are exactly those matched by wherelist.
    ''' </summary>
    Public Function Deletes(ByVal idata As IData, ByVal wherelist As System.Collections.ArrayList) As Integer Implements ISqlOperation.Deletes
        Dim _sqlParams As New SqlParams
        _sqlParams.TableName = idata.TableName
        _sqlParams.AddWhereParams(wherelist)
        Dim _sql As String = _sqlParams.GetSqlStatement(SqlOperationType.DELETE)
        Return ExecNonQuery(_sql)
    End Function

    ''' <summary>
    ''' Builds a SELECT with only the table name set, so no conditions, TOP or ordering are applied.
    ''' </summary>
    Public Function SelectAll(ByVal idata As IData) As System.Data.DataTable Implements ISqlOperation.SelectAll
        Dim _sqlParams As New SqlParams

        _sqlParams.TableName = idata.TableName
        Dim _sql As String = _sqlParams.GetSqlStatement(SqlOperationType.SELECT)
        Return ExecDataTable(_sql)
    End Function

    Public Function Selects(ByVal idata As IData, ByVal wherelist As System.Collections.ArrayList, Optional ByVal top As Integer = 0, Optional ByVal order As String = "") As System.Data.DataTable Implements ISqlOperation.Selects
        Dim _sqlParams As New SqlParams

        _sqlParams.TableName = idata.TableName

        ' A Nothing list means no WHERE clause, top 0 means no row limit and an empty order string
        ' means no ordering; each is added only when present.
        If wherelist IsNot Nothing Then
            _sqlParams.AddWhereParams(wherelist)
        End If
        If top <> 0 Then
            _sqlParams.Add(New SqlParam("Top", top.ToString, SqlFunType.TOP))
        End If

        If order <> "" Then
            _sqlParams.Add(New SqlParam("", order, SqlFunType.ORDER))
        End If
        Dim _sql As String = _sqlParams.GetSqlStatement(SqlOperationType.SELECT)
        Return ExecDataTable(_sql)
    End Function

    ''' <summary>
    ''' Looks up one row by the object's key values and, when isReturnObject is True, copies that
    ''' row's columns into the object's Field properties. It returns whether any row matched.
    ''' </summary>
    Public Function SelectSingle(ByRef idata As IData, Optional ByVal isReturnObject As Boolean = True) As Boolean Implements ISqlOperation.SelectSingle
        Dim _sqlParams As New SqlParams
        Dim _props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(idata)

        _sqlParams.TableName = idata.TableName
        For Each item As System.ComponentModel.PropertyDescriptor In _props
            Dim dataAttr As DataAttribute
            dataAttr = PropertyDescriptor.DataAttribute(item)
            If Not dataAttr.IsEmpty Then
                Dim dfname As String = dataAttr.Name
                If String.IsNullOrEmpty(dfname) Then
                    dfname = item.Name
                End If

                ' Only IdentityKey and FieldKey properties build the WHERE clause; all other
                ' properties are passed over for the lookup.
                Select Case dataAttr.FieldType
                    Case DataType.IdentityKey, DataType.FieldKey
                        setWhereParams(dfname, item, _sqlParams, idata)
                    Case Else
                        Continue For
                End Select
            End If
        Next

        Dim _sql As String = _sqlParams.GetSqlStatement(SqlOperationType.SELECT)
        Dim dt As DataTable = ExecDataTable(_sql)
        Dim rowCount As Integer
        rowCount = dt.Rows.Count
        ' Only the first row is used even if the keys match several rows.
        If rowCount > 0 And isReturnObject Then
            For Each col As DataColumn In dt.Columns
                Dim _cName As String = col.ColumnName
                For Each item As System.ComponentModel.PropertyDescriptor In _props
                    Dim dataAttr As DataAttribute
                    dataAttr = PropertyDescriptor.DataAttribute(item)
                    If Not dataAttr.IsEmpty Then
                        Dim dfname As String = dataAttr.Name
                        If ZenvaNex.String.IsNullOrEmpty(dfname) Then
                            dfname = item.Name
                        End If
                        ' Column and data-field names are compared case-sensitively, so a column
                        ' whose case differs from the mapped name is not copied back.
                        If dfname = _cName Then
                            Select Case dataAttr.FieldType
                                ' Only Field properties receive values, so key properties keep
                                ' what the caller set. DBNull columns are skipped, leaving the
                                ' property's existing value untouched.
                                Case DataType.Field
                                    If Not IsDBNull(dt.Rows(0)(_cName)) Then item.SetValue(idata, dt.Rows(0)(_cName))
                                    ' Stops scanning properties once the matching Field has been
                                    ' handled; a non-field match keeps the scan going.
                                    Exit For
                                Case Else
                                    Continue For
                            End Select
                        End If
                    End If
                Next
            Next

        End If
        Return rowCount > 0
    End Function

    ''' <summary>
    ''' Appends a timestamped SQL entry to Log.txt when the Debug app setting is "True". When the
    ''' setting is missing it defaults to "False" and nothing is written.
    ''' </summary>
    Public Shared Sub SaveLog(ByVal TxtStr As String, ByVal tempDir As String)
        Dim saveLogBol As Boolean = If(WebConfigurationManager.AppSettings("Debug"), "False")
        If saveLogBol = False Then
            Exit Sub
        End If
        ' Any failure while writing, including the lack of a current HTTP request, is caught and
        ' ignored, so logging can never stop the query that called it.
        Try
            ' The path is the web application's physical root plus tempDir, which the Exec methods
            ' always pass as an empty string.
            Dim fname As String = System.Web.HttpContext.Current.Request.PhysicalApplicationPath + tempDir + "Log.txt"
            Dim sw As New StreamWriter(fname, True, System.Text.Encoding.UTF8)
            Dim _heand As String = "---------------------------------------" & vbCrLf & "DateTime : " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbCrLf & "Sql : "
            TxtStr = _heand & TxtStr
            TxtStr &= vbCrLf
            sw.Write(TxtStr)
            sw.Close()
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
