' Stores directed friend links between two user names in DT_Friends and lets callers list a user's
' friends or add a link. UserFriend is the two-column record, and UserFriends runs its queries
' through its Data record. Provider is the single entry point that creates both. Adding goes
' through UserFriends.CreateInstance, which checks for an identical pair before inserting.
Imports ZenvaNex.Collections.Hash
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports System
Imports System.Data

Namespace UserFriend
    Public Class UserFriend : Inherits DataBase : Implements IUserFriend
#Region "IUserFriend 成员"

        Dim _UserName As String
        Dim _FriendName As String

        ''' <summary>
        ''' Must equal the number of DataAttribute-marked properties, indices 0 and 1.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 2
            End Get
        End Property

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_Friends"
            End Get
        End Property

        ''' <summary>
        ''' Each setter passes Updated the same index as its DataAttribute, so the two must change
        ''' together.
        ''' </summary>
        <DataAttribute(0, DataType.Str), ZenvaNex.ComponentModel.Edit(True, "好友用户名")> _
        Public Property FriendName() As String Implements IUserFriend.FriendName
            Get
                Return _FriendName
            End Get
            Set(ByVal value As String)
                _FriendName = value
                MyBase.Updated(0)
            End Set
        End Property

        <DataAttribute(1, DataType.Str), ZenvaNex.ComponentModel.Edit(True, "用户名")> _
        Public Property UserName() As String Implements IUserFriend.UserName
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
                MyBase.Updated(1)
            End Set
        End Property

#End Region
    End Class

    Public Class UserFriends : Inherits InstancesBase
        Dim UserFriend As UserFriend
        ''' <summary>
        ''' Created lazily on first read; the setter converts the IData back to UserFriend, so any
        ''' other IData type fails at run time.
        ''' </summary>
        Public Overrides Property Data() As IData
            Get

                If UserFriend Is Nothing Then UserFriend = New UserFriend
                Return UserFriend
            End Get
            Set(ByVal value As IData)
                UserFriend = value
            End Set
        End Property

        Public Overrides Sub WriteLog(ByVal idate As IData, ByVal type As LogType, Optional ByVal where As String = "")
            BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub
        ''' <summary>
        ''' Filters on UserName only, so it returns links this user owns, not links that name them
        ''' as FriendName.
        ''' </summary>
        Public Function GetFriendsByUserName(ByVal userName As String) As DataTable

            Dim dt As New DataTable
            Dim arrList As New ArrayList
            Dim param As New SqlWhereParam("UserName", userName)
            arrList.Add(param)
            dt = Me.SelectsInstance(arrList)
            Return dt
        End Function

        Public Function CreateInstance() As Boolean
            ' Works on the current Data record, so the caller fills its fields before calling.
            Dim userFriendObj As UserFriend = Data
            If String.IsNullOrEmpty(userFriendObj.FriendName) Or String.IsNullOrEmpty(userFriendObj.UserName) Then
                Return False
            End If
            Dim arrList As New ArrayList
            Dim param As New SqlWhereParam("UserName", userFriendObj.UserName)
            arrList.Add(param)

            param = New SqlWhereParam("FriendName", userFriendObj.FriendName, SqlWhereType.Equel, LogicType.AND)
            arrList.Add(param)
            ' Both names are compared as given, so (A, B) and (B, A) are separate links.
            Dim dt As DataTable = Me.SelectsInstance(arrList)
            Dim count As Integer = dt.Rows.Count
            ' An identical existing pair counts as success: True comes back and nothing is
            ' inserted.
            If count > 0 Then


                Return True
            End If

            Return MyBase.CreateInstance()
        End Function


    End Class

    Public Class Provider : Inherits ZenvaNex.Activator.ProviderBase

        ''' <summary>
        ''' Built once when the class is first used; the private constructor keeps it the only
        ''' Provider.
        ''' </summary>
        Private Shared _Instance As New Provider

        Private Sub New()
            MyBase.New("BLL", "UserFriend")

        End Sub


        Public Shared Function NewFriend() As IUserFriend
            Return _Instance.NewInstance(Of UserFriend)("UserFriend")
        End Function

        Public Shared ReadOnly Property UserFriends() As UserFriends
            Get
                Return _Instance.GetInstance(Of UserFriends)("UserFriends")
            End Get
        End Property

    End Class
End Namespace
