Namespace ComponentModel
Public Enum DataType
	Field = 0
	FieldKey = 1
	IdentityKey = 2
	' Names the entities use for the three roles
	Normal = Field
	Common = Field
	Data = Field
	First = Field
	[String] = Field
	Str = Field
	Key = FieldKey
	PrimaryKey = FieldKey
	Guid = FieldKey
	NonCommon = FieldKey
	Num = FieldKey
	Identity = IdentityKey
	Int32 = IdentityKey
	[Int] = IdentityKey
End Enum
End Namespace
