' Declares a message from one user to another with a title, body, creation time, delivery state, a
' read flag and a parent message ID.
Imports Zenvanex.DAL

Imports Zenvanex.DAL.ComponentModel
Imports System

Namespace Message
    Public Interface IMessage

#Region "Message 成员"


        Property ID() As System.Guid

        Property ReceiveUserName() As String

        Property SendUserName() As String


        Property Title() As String


        Property Context() As String


        Property CreationDate() As System.DateTime

        '0未发送,1发送成功
        Property State() As Integer
        Property IsReaded() As Boolean


        Property ParentID() As System.Guid

#End Region

    End Interface


End Namespace
