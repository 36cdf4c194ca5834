Namespace ComponentModel
Public Enum DataType
	Field = 0
	FieldKey = 1
	IdentityKey = 2
End Enum
End Namespace
