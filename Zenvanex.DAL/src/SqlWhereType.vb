Imports System

''' <summary>
''' Where type
''' </summary>
''' <remarks></remarks>
Public Enum SqlWhereType

    ''' <summary>
    ''' GetWhereClause renders each member as a comparison, a LIKE or IN test, raw text, or a
    ''' bracket.
    ''' </summary>
    Equal
    ''' <summary>
    ''' Rendered as "&gt;" by GetWhereClause.
    ''' </summary>
    [Then]
    Less
    ThenOrEqual
    LessOrEqual
    NotEqual
    ''' <summary>
    ''' Appended as raw text, with no connector added.
    ''' </summary>
    CUSTOM
    [LIKE]
    [IN]
    StartBracket
    EndBracket
    ' Other names callers use for the same conditions
    EQ = Equal
    ''' <summary>
    ''' The names below are aliases, so each shares the value of the condition it names.
    ''' </summary>
    [Equals] = Equal
    Equel = Equal
    LogicEqual = Equal
    等于 = Equal
    NotEquals = NotEqual
    lg = NotEqual
    GE = ThenOrEqual
    GreaterEqual = ThenOrEqual
    GreaterOrEquals = ThenOrEqual
    LE = LessOrEqual
    LessEqual = LessOrEqual
    LessOrEquals = LessOrEqual
    LIKEALL = [LIKE]
    Contains = [LIKE]
    包含 = [LIKE]
    Bracket0 = StartBracket
    Bracket1 = EndBracket
End Enum
