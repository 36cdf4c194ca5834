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
    ' Other names callers use for the same connectors
    None = [NULL]
    _None = [NULL]
    Begin = [NULL]
    开始 = [NULL]
    _And = [AND]
    And_ = [AND]
    [AndAlso] = [AND]
    并且 = [AND]
End Enum
