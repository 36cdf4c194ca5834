' Holds the single Tag provider, built once with the BLL and Tag keys, through which callers
' create Tag records and reach the shared Tags collection.
Imports ZenvaNex.Activator

Namespace Tag
    Public Class Provider : Inherits ZenvaNex.Activator.ProviderBase

        Shared _Instance As New Provider

        Private Sub New()
            MyBase.New("BLL", "Tag")
        End Sub


        Public Shared Function NewTag() As ITag
            Return _Instance.NewInstance(Of Tag)("Tag")
        End Function

        Public Shared ReadOnly Property Tags() As Tags
            Get
                Return _Instance.GetInstance(Of Tags)("Tags")
            End Get
        End Property
    End Class
End Namespace
