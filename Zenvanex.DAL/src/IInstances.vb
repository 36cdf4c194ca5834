Imports System
Imports System.Data

''' <summary>
''' data instances
''' </summary>
''' <remarks></remarks>
Public Interface IInstances

#Region "instance function"

    ''' <summary>
    ''' insert data
    ''' </summary>
    ''' <returns>bool</returns>
    ''' <remarks></remarks>
    Function CreateInstance() As Boolean

    ''' <summary>
    ''' update data
    ''' </summary>
    ''' <param name="isWriteLog"></param>
    ''' <returns>bool</returns>
    ''' <remarks></remarks>
    Function UpdateInstance(Optional ByVal isWriteLog As Boolean = True) As Boolean


    ''' <summary>
    ''' update datas
    ''' </summary>
    ''' <param name="wherelist"></param>
    ''' <returns>成功修改的条数</returns>
    ''' <remarks></remarks>
    Function UpdatesInstance(ByVal wherelist As ArrayList, Optional ByVal isWriteLog As Boolean = True) As Integer

    ''' <summary>
    ''' del data
    ''' </summary>
    ''' <returns>bool</returns>
    ''' <remarks></remarks>
    Function DeleteInstance(Optional ByVal isWriteLog As Boolean = True) As Boolean

    ''' <summary>
    ''' del datas
    ''' </summary>
    ''' <param name="wherelist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function DeletesIntance(ByVal wherelist As ArrayList, Optional ByVal isWriteLog As Boolean = True) As Integer

    ''' <summary>
    ''' get all data
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function SelectAllInstance() As DataTable

    ''' <summary>
    ''' get all data
    ''' </summary>
    ''' <param name="wherelist"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function SelectsInstance(ByVal wherelist As ArrayList, Optional ByVal order As String = "") As DataTable

    ''' <summary>
    ''' get single data
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function SelectSingleInstance() As Boolean

    ''' <summary>
    ''' get top num data
    ''' </summary>
    ''' <param name="top"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function SelectTop(ByVal top As Integer, Optional ByVal order As String = "") As DataTable
    ''' <summary>
    ''' get top num data's
    ''' </summary>
    ''' <param name="top"></param>
    ''' <param name="wherelist"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function SelectTop(ByVal top As Integer, ByVal wherelist As ArrayList, Optional ByVal order As String = "") As DataTable


    ''' <summary>
    ''' get page
    ''' </summary>
    ''' <param name="pageIndex"></param>
    ''' <param name="pageSize"></param>
    ''' <param name="pageCount"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetPageInstance(ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer, Optional ByVal order As String = "") As DataTable

    ''' <summary>
    ''' get page
    ''' </summary>
    ''' <param name="pageIndex"></param>
    ''' <param name="pageSize"></param>
    ''' <param name="pageCount"></param>
    ''' <param name="wherelist"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetPageInstance(ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer, ByVal wherelist As ArrayList, Optional ByVal order As String = "") As DataTable

    ''' <summary>
    ''' get page
    ''' </summary>
    ''' <param name="sql"></param>
    ''' <param name="pageIndex"></param>
    ''' <param name="pageSize"></param>
    ''' <param name="pageCount"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetPageInstance(ByVal sql As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer) As DataTable


    ''' <summary>
    ''' get single value
    ''' </summary>
    ''' <param name="wherelist"></param>
    ''' <param name="fieldName"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ScalarFieldValue(ByVal wherelist As ArrayList, ByVal fieldName As String, Optional ByVal order As String = "") As Object

    ''' <summary>
    ''' exce sql
    ''' </summary>
    ''' <param name="sql"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ExceSql(ByVal sql As String) As DataTable

#End Region

End Interface
