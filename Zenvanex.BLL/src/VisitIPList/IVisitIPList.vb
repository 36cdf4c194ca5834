' Declares read-write properties combining a Guid ID, an address string, a user name, an Integer
' MediaID and several Boolean flags; the interface defines no rule linking these flags.
Imports System


Namespace VisitIPList
Public Interface IVisitIPList

#Region "属性"

	Property ID() As Guid
	''' <summary>
	''' CreationDate is a non-nullable DateTime, so an unset value reads as DateTime.MinValue.
	''' </summary>
	Property CreationDate() As DateTime
	Property IPAddress() As String
	Property UserName() As String
	Property IsPoint() As Boolean
	Property IsTreadOrPeak() As Boolean
	Property IsPlayer() As Boolean
	Property MediaID() As Integer
	Property IsHD() As Boolean
#End Region

End Interface

End Namespace
