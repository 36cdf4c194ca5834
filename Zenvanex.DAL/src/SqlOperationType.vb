Imports System

''' <summary>
''' Sql operation type
''' </summary>
''' <remarks></remarks>
Public Enum SqlOperationType
    [SELECT] = 0
    INSERT = 1
    UPDATE = 2
    DELETE = 3
    EXEC = 4
End Enum
