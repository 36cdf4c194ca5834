Imports System

''' <summary>
''' field update type
''' </summary>
''' <remarks></remarks>
Public Enum DataUpdatedType
    ''' <summary>
    ''' not update
    ''' </summary>
    NotUpdated = 0
    ''' <summary>
    ''' edit
    ''' </summary>
    Updated = 1
End Enum
