Imports System

''' <summary>
 ''' 逻辑类型
 ''' </summary>
 ''' <remarks></remarks>
Public Enum LogicType
    [AND]
    [OR]
    [NOT]
    [NULL]
End Enum
