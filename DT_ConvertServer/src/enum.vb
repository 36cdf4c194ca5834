''' <summary>
''' Enumerations and the HHModel record carry a queue entry's settings from the database rows to the
''' conversion thread.
''' </summary>
Public Enum ActionType
    ToFLV = 0
    ToFLV_HD = 1
    To3GP = 2
    ToDGV = 3
    CreatImage = 10
    CreatDGP = 20
End Enum
Public Enum ConvertAction
    Normal = 0
    NormalImage = 1
    HD = 169
    HDImage = 170
End Enum
Public Enum ConvertProviderType
    NONE = 0
    Mencoder = 1
    FFMPEG = 2
End Enum

''' <summary>
''' Filled from the database rows in Execute and handed to ThreadExec as the thread argument.
''' </summary>
Friend Structure HHModel
    Public ID As String
    Public FileName As String
    Public FileExt As String
    Public Name As String
    Public Detail As String
    Public Type As Integer
    Public ImageTime As Integer
    Public IsHD As Boolean

    Public MediaType As MediaType
End Structure

Public Enum MediaType
    Video = 0
    Record = 1
    Audio = 2
End Enum
