' Declares three read-write properties pairing two name strings with a DateTime; nothing here
' requires the names to be non-empty.
Imports System


Namespace Visit
Public Interface IVisit

#Region "属性"

	Property HostName() As String
	Property VisitorName() As String
	Property VisitTime() As DateTime
#End Region

End Interface
End Namespace
