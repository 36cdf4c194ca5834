Imports System

''' <summary>
''' log type
''' </summary>
''' <remarks></remarks>
Public Enum LogType
    ''' <summary>
    ''' update
    ''' </summary>
    Update = 0
    ''' <summary>
    ''' add
    ''' </summary>
    Insert = 1
    ''' <summary>
    ''' delete 
    ''' </summary>
    Delete = 2
    ''' <summary>
    ''' other names of Insert
    ''' </summary>
    Add = Insert
    Create = Insert
    CreateInstance = Insert
End Enum
