' Gives callers one shared Provider, created by the shared field because the constructor is
' private. It hands out new VisitIPList records and the VisitIPLists collection through
' ProviderBase.
Imports Zenvanex.DAL

Namespace VisitIPList
    Public Class Provider : Inherits ZenvaNex.Activator.ProviderBase

        Private Shared _Instance As New Provider

        Private Sub New()
            MyBase.New("BLL", "VisitIPList")

        End Sub
        Public Shared ReadOnly Property VisitIPLists() As VisitIPLists
            Get
                Return _Instance.GetInstance(Of VisitIPLists)("VisitIPLists")
            End Get
        End Property

        Public Shared Function NewVisitIPList() As IVisitIPList
            Return _Instance.NewInstance(Of VisitIPList)("VisitIPList")
        End Function


    End Class
End Namespace
