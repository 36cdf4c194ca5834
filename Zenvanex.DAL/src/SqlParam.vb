''' <summary>
''' Holds one column name and value, plus the SqlFunType that picks the clause SqlParams renders it
''' into. The constructor defaults to SELECT.
''' </summary>
Public Structure SqlParam
    Public Name As String
    Public Value As Object
    Public FunType As SqlFunType

#Region "construct"

    Public Sub New(ByVal name As String, ByVal obj As Object, Optional ByVal sqlFunType As SqlFunType = SqlFunType.SELECT)
        Me.Name = name
        Me.Value = obj
        FunType = sqlFunType
    End Sub

#End Region

    Public Sub SetVale(ByVal obj As Object)
        Value = obj
    End Sub


End Structure
