Imports System

''' <summary>
''' orderby type
''' </summary>
''' <remarks></remarks>
Public Enum OrderType
    ''' <summary>
    ''' asc
    ''' </summary>
    ASC
    ''' <summary>
    ''' desc
    ''' </summary>
    DESC
End Enum
