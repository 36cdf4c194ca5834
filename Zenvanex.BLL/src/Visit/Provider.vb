' Gives callers one shared Provider, created by the shared field because the constructor is
' private. It hands out new Visit records and the Visits collection through ProviderBase.
Imports Zenvanex.DAL

Namespace Visit
    Public Class Provider : Inherits ZenvaNex.Activator.ProviderBase

        Private Shared _Instance As New Provider

        Private Sub New()
            MyBase.New("BLL", "Visit")

        End Sub
        Public Shared ReadOnly Property Visits() As Visits
            Get
                Return _Instance.GetInstance(Of Visits)("Visits")
            End Get
        End Property

        Public Shared Function NewVisit() As IVisit
            Return _Instance.NewInstance(Of Visit)("Visit")
        End Function


    End Class
End Namespace
