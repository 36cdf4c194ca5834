' Holds the single Template provider, created once with the BLL and Template keys through a
' private constructor, which creates Template records and returns the shared Templates collection
' that Tags uses to resolve template names.
Imports ZenvaNex.Activator

Namespace Template
    Public Class Provider : Inherits ZenvaNex.Activator.ProviderBase

        Shared _Instance As New Provider

        Private Sub New()
            MyBase.New("BLL", "Template")
        End Sub


        Public Shared Function NewTemplate() As ITemplate
            Return _Instance.NewInstance(Of Template)("Template")
        End Function

        Public Shared ReadOnly Property Templates() As Templates
            Get
                Return _Instance.GetInstance(Of Templates)("Templates")
            End Get
        End Property
    End Class
End Namespace
