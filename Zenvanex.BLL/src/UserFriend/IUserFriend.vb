' Declares a read-write pair of name strings, with no ordering or uniqueness rule of its own.
Imports System


Namespace UserFriend
Public Interface IUserFriend

#Region "属性"

	Property UserName() As String
	Property FriendName() As String
#End Region

End Interface
End Namespace
