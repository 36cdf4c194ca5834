Imports System

''' <summary>
'''write log class
''' </summary>
''' <remarks></remarks>
Public Interface IWriteLog

#Region "Method"

    ''' <summary>
    ''' Write log 
    ''' </summary>
    ''' <param name="idate"></param>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Sub WriteLog(ByVal idate As IData, ByVal type As LogType, Optional ByVal where As String = "")

#End Region

End Interface
