Imports System

''' <summary>
''' Sql where param
''' </summary>
''' <remarks></remarks>
Public Structure SqlWhereParam
    ''' <summary>
    ''' 字段名称
    ''' </summary>
    ''' <remarks>SqlParam.Name</remarks>
    Public Name As String
    ''' <summary>
    ''' 字段值
    ''' </summary>
    ''' <remarks>SqlParam.Value</remarks>
    Public Value As Object
    ''' <summary>
    ''' where 类型
    ''' </summary>
    ''' <remarks></remarks>
    Public WhereType As SqlWhereType
    ''' <summary>
    '''逻辑 类型
    ''' </summary>
    ''' <remarks></remarks>
    Public LogicType As LogicType

    Public Sub New(ByVal name As String, ByVal obj As Object, Optional ByVal whereType As SqlWhereType = SqlWhereType.Equal, Optional ByVal logicType As LogicType = Zenvanex.DAL.LogicType.NULL)
        Me.Name = name
        Me.Value = obj
        Me.WhereType = whereType
        Me.LogicType = logicType
    End Sub

End Structure
