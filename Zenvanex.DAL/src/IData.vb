Imports System

''' <summary>
'''model interface
''' </summary>
''' <remarks></remarks>
Public Interface IData

    ''' <summary>
    ''' set or get table name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property TableName() As String

#Region "field"


    ''' <summary>
    ''' set or get forms state array
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property UpdatedFields() As DataUpdatedType()
    ''' <summary>
    ''' Get column counts
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property Columns() As Integer
#End Region

End Interface
