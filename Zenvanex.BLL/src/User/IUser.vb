' Declares only read-write properties, with no methods, so any implementing class must give each
' member both a getter and a setter and carries all behaviour itself. The members mix identity,
' credential, lockout, counter and profile values behind one contract.
Imports System


Namespace User
Public Interface IUser

#Region "属性"

	Property ID() As Guid
	Property UserName() As String
	Property Nick() As String
	Property Password() As String
	Property Email() As String
	Property PasswordQuestion() As String
	Property PasswordAnswer() As String
	''' <summary>
	''' Each DateTime member is a non-nullable value type, so an unset date reads as
	''' DateTime.MinValue rather than Nothing.
	''' </summary>
	Property CreationDate() As DateTime
	Property IsApproved() As Boolean
	Property IsLockedOut() As Boolean
	Property LastLockoutDate() As DateTime
	Property LastLoginDate() As DateTime
	Property LastPasswordChangedDate() As DateTime
	Property FailedPasswordAttemptCount() As Integer
	Property FailedPasswordAttemptWindowStart() As DateTime
	Property TotalView() As Integer
	Property ImageUrl() As String
	Property Point() As Integer
	Property IsVipMember() As Boolean
	Property IsVipUser() As Boolean
	Property City() As String
	Property Province() As String
	Property RealName() As String
	''' <summary>
	''' Gender and IMType are plain Integers; the interface fixes no range or meaning for their
	''' values.
	''' </summary>
	Property Gender() As Integer
	Property IMType() As Integer
	Property IM() As String
	Property TEL() As String
	Property Birthday() As DateTime
#End Region

End Interface
End Namespace
