Imports System

''' <summary>
''' Where type
''' </summary>
''' <remarks></remarks>
Public Enum SqlWhereType

    Equal
    [Then]
    Less
    ThenOrEqual
    LessOrEqual
    NotEqual
    CUSTOM
    [LIKE]
    [IN]
    StartBracket
    EndBracket
End Enum
