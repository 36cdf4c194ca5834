Namespace ComponentModel
''' <summary>
''' Marks a property as a table column: its slot in UpdatedFields (Index) and its role (FieldType).
''' Name overrides the column name; empty means the property name.
''' </summary>
<AttributeUsage(AttributeTargets.Property, Inherited:=True)> _
Public NotInheritable Class DataAttribute
    Inherits Attribute

    Private _Index As Integer
    Private _FieldType As DataType
    Private _Name As String = ""
    Private _IsEmpty As Boolean

    ''' <summary>
    ''' Returned for unmarked properties, so they read as IsEmpty.
    ''' </summary>
    Public Shared ReadOnly [Default] As New DataAttribute(-1) With {._IsEmpty = True}

    Public Sub New(ByVal index As Integer, Optional ByVal type As DataType = DataType.Field)
        _Index = index
        _FieldType = type
    End Sub

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public ReadOnly Property FieldType() As DataType
        Get
            Return _FieldType
        End Get
    End Property

    Public ReadOnly Property Index() As Integer
        Get
            Return _Index
        End Get
    End Property

    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return _IsEmpty
        End Get
    End Property

    Public Overrides Function IsDefaultAttribute() As Boolean
        Return _IsEmpty
    End Function
End Class
End Namespace
