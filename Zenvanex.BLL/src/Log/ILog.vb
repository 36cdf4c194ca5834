' Declares one log entry: the user, a message, its creation time, and a GUID linking it to the
' record the entry concerns.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports System
Namespace Log
    Public Interface ILog

#Region "ILog 成员"

        ''' <summary>
        '''编号
        ''' </summary>
        Property ID() As System.Guid

        '相关信息ID
        Property Guid() As Guid

        '用户名
        Property UserName() As String

        '日志信息
        Property Message() As String

        '创建时间
        Property CreationDate() As Date

#End Region

    End Interface


End Namespace
