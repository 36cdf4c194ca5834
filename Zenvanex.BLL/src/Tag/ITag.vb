' Declares a tag with a type, template ID, system flag, SQL text and timestamps, plus enumerations
' for its kind and origin.
Imports Zenvanex.DAL

Namespace Tag
    Public Interface ITag


#Region "属性"

        Property ID() As Int32

        Property Name() As String

        Property Type() As TagType

        Property TempID() As Int32

        Property IsSys() As Boolean

        Property TSql() As String

        Property CreateTime() As DateTime

        Property UpdateTime() As DateTime
#End Region
    End Interface

    Public Enum TagIsSys
        Custom
        System
        ''' <summary>
        ''' Alias of System; both names equal 1.
        ''' </summary>
        Yes = System
    End Enum

    Public Enum TagType
        Obj
        Field
        Sql
        ''' <summary>
        ''' Alias of Sql; both names equal 2.
        ''' </summary>
        Table = Sql
    End Enum
End Namespace
