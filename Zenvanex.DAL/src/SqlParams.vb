Imports System
Imports System.Globalization

''' <summary>
''' Collects column parameters and WHERE conditions for one table and renders them as SQL text with
''' bracketed identifiers and inline literals. GetSqlStatement picks the statement builder, which
''' reads both lists. Enumerating the object yields only the column parameters.
''' </summary>
Public Class SqlParams
    Implements IEnumerable
    ''' <summary>
    ''' An unset table name renders as "[]" through InsertBrackets.
    ''' </summary>
    Private _tableName As String = ""
    ''' <summary>
    ''' These lists are untyped; the builders cast each element to SqlParam or SqlWhereParam in For
    ''' Each, so a wrong element type throws only when a statement is generated.
    ''' </summary>
    Private _params As New ArrayList
    Private _whereParams As New ArrayList

    Public Property TableName() As String
        Get
            Return _tableName
        End Get

        Set(ByVal value As String)
            _tableName = value
        End Set
    End Property
#Region "Methods"

    Public Sub Add(ByVal param As SqlParam)
        _params.Add(param)
    End Sub

    Public Sub AddWhereParam(ByVal param As SqlWhereParam)
        _whereParams.Add(param)
    End Sub

    ''' <summary>
    ''' Replaces the list reference with the caller's list, clearing the old list first unless it is
    ''' the same one; later AddWhereParam and ClearParams calls then change the caller's list too.
    ''' </summary>
    Public Sub AddWhereParams(ByRef params As ArrayList)
        If params IsNot _whereParams Then _whereParams.Clear()
        _whereParams = params
    End Sub

    Public Sub ClearParams()
        _params.Clear()
        _whereParams.Clear()
    End Sub
#End Region


    ''' <summary>
    ''' get whereparam
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property WhereParams() As ArrayList
        Get
            ' Returns the live list, so edits by the caller affect the next generated statement.
            Return _whereParams
        End Get
    End Property
    ''' <summary>
    ''' Get params
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property Params() As ArrayList
        Get
            Return _params
        End Get
    End Property

    ''' <summary>
    '''get sql statement 
    ''' </summary>
    ''' <param name="opration">sql statement type</param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Public Function GetSqlStatement(Optional ByVal opration As SqlOperationType = SqlOperationType.SELECT) As String
        Dim result As String = ""
        ' The count covers parameters of every FunType. getUpdate checks again for UPDATE-tagged
        ' ones; an operation not handled below returns "".
        If _params.Count = 0 And (opration = SqlOperationType.INSERT Or opration = SqlOperationType.UPDATE) Then Throw New NullReferenceException("INSERT UPDATE Operation need SQLParam!")
        Select Case opration
            Case SqlOperationType.SELECT
                result = getSelect()
            Case SqlOperationType.INSERT
                result = getInsert()
            Case SqlOperationType.UPDATE
                result = getUpdate()
            Case SqlOperationType.DELETE
                result = getDelete()

        End Select
        Return result
    End Function


#Region "getSqlStatement"
    ''' <summary>
    '''get delete statement
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getDelete() As String
        Dim result As String = ""
        Dim where As String = ""
        Dim str As String = ""
        Dim SQL As String = ""
        ' Starts a DELETE for the table; it is kept only when a WHERE clause follows.
        result = "DELETE " & InsertBrackets(Me.TableName)

        where = GetWhereClause(_whereParams)

       

        ' With no conditions, the result is replaced by a TRUNCATE TABLE statement, which removes
        ' all rows.
        If where <> "" Then
            result &= " WHERE " & where
        Else
            result = " TRUNCATE TABLE " & InsertBrackets(Me.TableName)
        End If

        Return result
    End Function

    ''' <summary>
    ''' get update statement
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getUpdate() As String
        Dim result As String = ""
        Dim where As String = ""
        Dim setvalue As String = ""
        Dim str As String = ""
        Dim SQL As String = ""
        ' Only UPDATE-tagged parameters become SET pairs, e.g. Name "Age", Value 30 gives "[Age] =
        ' 30,".
        For Each p As SqlParam In _params
            Select Case p.FunType
                Case SqlFunType.UPDATE
                    setvalue &= InsertBrackets(p.Name) & " = " & GetSqlStringByObjectType(p.Value) & ","
            End Select
        Next
        ' Reached when parameters exist but none are tagged UPDATE.
        If setvalue = "" Then Throw New NullReferenceException("update operation need parameters!")
        deleteLastChar(setvalue)
        result = "UPDATE " & InsertBrackets(Me.TableName) & " SET " & setvalue
        where = GetWhereClause(_whereParams)
        ' Without conditions the UPDATE applies to every row.
        If where <> "" Then
            result &= " WHERE " & where
        End If


        Return result
    End Function

    ''' <summary>
    ''' get insert statement
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getInsert() As String
        Dim result As String = ""
        Dim fiels As String = ""
        Dim values As String = ""
        ' Only INSERT-tagged parameters count; columns and values are appended in the same order,
        ' so they stay paired.
        For Each p As SqlParam In _params
            Select Case p.FunType
                Case SqlFunType.INSERT
                    fiels &= InsertBrackets(p.Name) & ","
                    values &= GetSqlStringByObjectType(p.Value) & ","
            End Select
        Next

        ' If none are INSERT-tagged, the output is "INSERT INTO [t] (  ) VALUES (  )".
        If fiels <> "" Then deleteLastChar(fiels)
        If values <> "" Then deleteLastChar(values)
        result = " INSERT INTO " & InsertBrackets(Me.TableName) & " ( " & fiels & " ) VALUES ( " & values & " ) "

        Return result
    End Function

    ''' <summary>
    ''' Get select statement
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getSelect() As String
        Dim result As String = ""
        Dim fiels As String = ""
        Dim orderby As String = ""
        Dim where As String = ""
        Dim order As String = ""
        ' SELECT entries become bracketed columns. ORDER values are added as raw text, so a value
        ' such as "Name DESC" passes through. For TOP, the last entry wins, and Convert.ToInt64
        ' throws on non-numeric values.
        For Each p As SqlParam In _params
            Select Case p.FunType
                Case SqlFunType.SELECT
                    fiels &= InsertBrackets(p.Name) & ","
                Case SqlFunType.ORDER
                    orderby = orderby + p.Value + ","
                Case SqlFunType.TOP
                    order = " TOP " & Convert.ToInt64(p.Value).ToString & " "
            End Select
        Next
        ' No SELECT columns means "* ". With columns Id and Name and TOP 5, the result is "SELECT
        ' TOP 5 [Id],[Name] FROM [t]".
        If fiels = "" Then fiels = "* " Else deleteLastChar(fiels)
        result = "SELECT " & order & fiels & " FROM " & InsertBrackets(Me.TableName)

        where = GetWhereClause(_whereParams)

        If where <> "" Then
            result &= " WHERE " & where
        End If
        ' ORDER BY comes after the WHERE clause, in parameter order.
        If orderby <> "" Then
            deleteLastChar(orderby)
            result &= " ORDER BY " & orderby
        End If
        Return result
    End Function

    ''' <summary>
    '''get like clasue
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLikeClause(ByVal param As SqlWhereParam) As String
        Dim key As String = ""
        Dim value As String = ""
        ' Puts the logic prefix before the column, so the LIKE condition joins the clause like the
        ' comparisons do.
        key = getLogicType(param.LogicType) & InsertBrackets(param.Name)
        ' Wraps the value in % for a contains match. The underscore replacement below makes "_"
        ' literal: Value "a_b" becomes "'%a[_]b%'".
        value = GetSqlStringByObjectType("%" & param.Value & "%")

        Return key & " LIKE " & value.Replace("_", "[_]") & ""

    End Function

    ''' <summary>
    '''get in clause
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetInClause(ByVal param As SqlWhereParam) As String
        Dim key As String = ""
        Dim value As String = ""
        key = getLogicType(param.LogicType) & InsertBrackets(param.Name)
        ' A String is not an ICollection, so a single string becomes one quoted item. A list {1,
        ' 2, "x"} gives "IN (1,2,'x')".
        If TypeOf (param.Value) Is ICollection Then
            For Each t As Object In CType(param.Value, ICollection)
                value &= GetSqlStringByObjectType(t) & ","
            Next
            deleteLastChar(value)
        Else
            value = GetSqlStringByObjectType(param.Value)
        End If
        ' An empty collection yields "IN (NULL)", which matches no rows.
        If value = "" Then value = "NULL"

        Return key & " IN (" & value & ")"

    End Function

    ''' <summary>
    '''get where clause by param 
    ''' </summary>
    ''' <param name="whereParams"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWhereClause(ByVal whereParams As ArrayList) As String
        Dim where As String = ""
        ' A null or empty list gives "", which the builders treat as no WHERE clause.
        If whereParams Is Nothing OrElse whereParams.Count = 0 Then Return where
        For Each wp As SqlWhereParam In whereParams
            ' No AND/OR at the start or after "(", and AND where two conditions meet without one
            If wp.WhereType <> SqlWhereType.EndBracket AndAlso wp.WhereType <> SqlWhereType.CUSTOM Then
                If where.Trim = "" OrElse where.EndsWith("(") Then
                    If wp.LogicType <> LogicType.NOT Then wp.LogicType = LogicType.NULL
                ElseIf wp.LogicType = LogicType.NULL Then
                    wp.LogicType = LogicType.AND
                End If
            End If
            ' Tracing [A=1 (NULL), StartBracket (OR), B=2 (NULL), C=3 (OR), EndBracket (NULL)]
            ' gives "[A] = 1 OR ([B] = 2 OR [C] = 3)". EndBracket and CUSTOM keep whatever
            ' LogicType they carry.
            Select Case wp.WhereType
                Case SqlWhereType.Equal
                    where &= getLogicType(wp.LogicType) & InsertBrackets(wp.Name) & " = " & GetSqlStringByObjectType(wp.Value)
                Case SqlWhereType.Less
                    where &= getLogicType(wp.LogicType) & InsertBrackets(wp.Name) & " < " & GetSqlStringByObjectType(wp.Value)
                ' Then and ThenOrEqual render as > and >=.
                Case SqlWhereType.Then
                    where &= getLogicType(wp.LogicType) & InsertBrackets(wp.Name) & " > " & GetSqlStringByObjectType(wp.Value)
                Case SqlWhereType.LessOrEqual
                    where &= getLogicType(wp.LogicType) & InsertBrackets(wp.Name) & " <= " & GetSqlStringByObjectType(wp.Value)
                Case SqlWhereType.ThenOrEqual
                    where &= getLogicType(wp.LogicType) & InsertBrackets(wp.Name) & " >= " & GetSqlStringByObjectType(wp.Value)
                Case SqlWhereType.NotEqual
                    where &= getLogicType(wp.LogicType) & InsertBrackets(wp.Name) & " <> " & GetSqlStringByObjectType(wp.Value)
                ' IN and LIKE helpers add their own logic prefix.
                Case SqlWhereType.IN
                    where &= GetInClause(wp)
                Case SqlWhereType.LIKE
                    where &= GetLikeClause(wp)
                ' Custom text is appended as is, with no connector, so it must carry its own AND
                ' or OR.
                Case SqlWhereType.CUSTOM
                    where &= wp.Value
                Case SqlWhereType.StartBracket
                    where &= getLogicType(wp.LogicType) & "("
                Case SqlWhereType.EndBracket
                    where &= getLogicType(wp.LogicType) & ")"
            End Select
        Next
        Return where
    End Function

    ''' <summary>
    ''' Each connector is padded with spaces; NULL and any other value give "", so no connector is
    ''' written.
    ''' </summary>
    Public Shared Function getLogicType(ByVal param As LogicType) As String
        Select Case param
            Case LogicType.AND
                Return " AND "
            Case LogicType.OR
                Return " OR "
            Case LogicType.NOT
                Return " NOT "
            Case Else
                Return ""
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Doubling "]" keeps the name one identifier: "a]b" becomes "[a]]b]". "dbo.T" becomes
    ''' "[dbo.T]", not a schema-qualified name.
    ''' </summary>
    Public Shared Function InsertBrackets(ByVal str As String) As String
        If str = "*" Then Return str
        Return "[" & If(str, String.Empty).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Builders use this to drop the trailing comma from a joined list.
    ''' </summary>
    Public Shared Sub deleteLastChar(ByRef str As String)
        If str.Length > 0 Then
            str = str.Substring(0, str.Length - 1)
        End If
    End Sub

    ''' <summary>
    ''' Get date whith str
    ''' </summary>
    ''' <param name="obj">Object</param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSqlStringByObjectType(ByVal obj As Object) As String
        ' Nothing becomes the empty string literal '', not NULL.
        Dim result As String = ""
        If obj Is Nothing Then
            result = "''"
            Return result
        End If
        ' These numeric types are written unquoted in invariant culture (1.5D gives "1.5").
        ' Double, Short and Byte fall through to the quoted text branch.
        If TypeOf obj Is Integer Or TypeOf obj Is Decimal Or TypeOf obj Is Long Or TypeOf obj Is Single Then
            result = Convert.ToString(obj, CultureInfo.InvariantCulture)
        ElseIf TypeOf obj Is DateTime Or TypeOf obj Is Date Then
            ' A date equal to tick 0 is replaced with the current time. All dates use an ISO-8601
            ' form with milliseconds.
            Dim dtnull As New Date(0)
            If obj.ToString = dtnull.ToString Then
                result = "'" & Date.Now.ToString("yyyy-MM-dd'T'HH:mm:ss.fff", CultureInfo.InvariantCulture) & "'"
            Else
                result = "'" & CDate(obj).ToString("yyyy-MM-dd'T'HH:mm:ss.fff", CultureInfo.InvariantCulture) & "'"
            End If

        ElseIf TypeOf obj Is String Then
            result = "'" & obj.ToString.Replace("'", "''") & "'"
        ElseIf TypeOf obj Is Boolean Then
            ' Booleans become 1 or 0.
            result = IIf(obj.ToString.ToLower = "true", 1, 0)
        ElseIf obj.GetType.BaseType Is GetType(System.Enum) Then
            Dim i As Int32 = CInt(obj)
            result = i.ToString
        Else
            ' Any other type is quoted from its ToString, with single quotes doubled.
            result = "'" & obj.ToString.Replace("'", "''") & "'"
        End If
        Return result
    End Function

    ''' <summary>
    ''' Where conditions are not part of the enumeration.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _params.GetEnumerator()
    End Function

End Class
