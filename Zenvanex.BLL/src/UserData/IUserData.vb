' Declares read-write properties that hold a UserName string alongside Integer counters and
' free-text fields; implementers supply all storage and validation.
Imports System


Namespace UserData
Public Interface IUserData

#Region "属性"

	Property UserName() As String
	Property MediaCount() As Integer
	Property CommentCount() As Integer
	Property Company() As String
	Property Url() As String
	Property AlbumCount() As Integer
#End Region

End Interface
End Namespace
