Imports System
Imports System.Data

''' <summary>
''' provider interface
''' </summary>
''' <remarks></remarks>
Public Interface ISqlOperation

    ''' <summary>
    ''' Connection string
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ConnectionString() As String
    ''' <summary>
    '''Where param
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property whereParams() As ArrayList

#Region "three method of sql operation"

    ''' <summary>
    ''' execute not query 
    ''' </summary>
    ''' <param name="inSqlStr">sql string or customer stored procdure name</param>
    ''' <param name="cmdType">CommandType</param>
    ''' <returns>影响的数据行数</returns>
    ''' <remarks></remarks>
    Function ExecNonQuery(ByVal inSqlStr As String, Optional ByVal cmdType As CommandType = CommandType.[Text]) As Integer

    ''' <summary>
    ''' execute scalar
    ''' </summary>
    ''' <param name="inSqlStr">sql string or customer stored procdure name</param>
    ''' <param name="cmdType">CommandType</param>
    ''' <returns>第一行第一列数据</returns>
    ''' <remarks></remarks>
    Function ExecScalar(ByVal inSqlStr As String, Optional ByVal cmdType As CommandType = CommandType.[Text]) As String


    ''' <summary>
    ''' execute datatable
    ''' </summary>
    ''' <param name="inSqlStr">sql string or customer stored procdure name</param>
    ''' <param name="inTableNum">datatable index</param>
    ''' <param name="cmdType">CommandType</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Function ExecDataTable(ByVal inSqlStr As String, Optional ByVal inTableNum As Integer = 0, Optional ByVal cmdType As CommandType = CommandType.[Text]) As DataTable


#End Region


#Region "add update get delete operation"

    ''' <summary>
    ''' insert data
    ''' </summary>
    ''' <param name="idata"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Insert(ByVal idata As IData) As Integer


    ''' <summary>
    ''' update data
    ''' </summary>
    ''' <param name="idata"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Update(ByVal idata As IData) As Integer


    ''' <summary>
    ''' update data
    ''' </summary>
    ''' <param name="idata"></param>
    ''' <param name="wherelist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Updates(ByVal idata As IData, ByVal wherelist As ArrayList) As Integer


    ''' <summary>
    ''' delete data
    ''' </summary>
    ''' <param name="idata"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Delete(ByVal idata As IData) As Integer

    ''' <summary>
    ''' delete data
    ''' </summary>
    ''' <param name="idata"></param>
    ''' <param name="wherelist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Deletes(ByVal idata As IData, ByVal wherelist As ArrayList) As Integer


    ''' <summary>
    ''' 获取所有记录
    ''' </summary>
    ''' <param name="idata">数据实体信息</param>
    ''' <returns>테이블</returns>
    ''' <remarks></remarks>
    Function SelectAll(ByVal idata As IData) As DataTable

    ''' <summary>
    ''' 获取条件所有记录
    ''' </summary>
    ''' <param name="idata">数据实体信息</param>
    ''' <param name="wherelist">条件list</param>
    ''' <param name="order">排序string</param>
    ''' <returns>테이블</returns>
    ''' <remarks></remarks>
    Function Selects(ByVal idata As IData, ByVal wherelist As ArrayList, Optional ByVal top As Integer = 0, Optional ByVal order As String = "") As DataTable

    ''' <summary>
    ''' 获取一条记录
    ''' </summary>
    ''' <param name="idata">Data</param>
    ''' <param name="isReturnObject">返回对象值</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function SelectSingle(ByRef idata As IData, Optional ByVal isReturnObject As Boolean = True) As Boolean

#End Region

End Interface
