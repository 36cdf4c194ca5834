''' <summary>
''' Base of every entity: the table, its column count and which fields were set since creation.
''' </summary>
Public MustInherit Class DataBase
    Implements IData

    Private _UpdatedFields As DataUpdatedType()

    Public Sub New()
    End Sub

    Public MustOverride ReadOnly Property TableName() As String Implements IData.TableName

    ''' <summary>
    ''' Highest Data index + 1.
    ''' </summary>
    Public MustOverride ReadOnly Property Columns() As Integer Implements IData.Columns

    Public ReadOnly Property UpdatedFields() As DataUpdatedType() Implements IData.UpdatedFields
        Get
            If _UpdatedFields Is Nothing Then
                _UpdatedFields = New DataUpdatedType(Columns - 1) {}
            End If
            Return _UpdatedFields
        End Get
    End Property

    ''' <summary>
    ''' Marks the field with this Data index as changed, so Update writes it.
    ''' </summary>
    Protected Sub Updated(ByVal index As Integer)
        UpdatedFields(index) = DataUpdatedType.Updated
    End Sub

End Class
