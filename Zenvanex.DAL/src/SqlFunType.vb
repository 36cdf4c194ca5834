''' <summary>
''' Tags each SqlParam with the statement clause SqlParams builds from it.
''' </summary>
Public Enum SqlFunType
	None = 0
	[SELECT] = 1
	INSERT = 2
	UPDATE = 3
	DELETE = 4
	EXEC = 5
	TOP = 6
	CUSTOMFEILD = 8
	ORDER = 9
End Enum
