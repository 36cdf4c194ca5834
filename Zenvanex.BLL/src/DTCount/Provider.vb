' Holds a single shared Provider, made in the shared constructor with "BLL" and "DTCount", which
' hands out the DTCountService and new DTCount records, each looked up by name.
Imports ZenvaNex.Activator

Namespace DTCount
    Public Class Provider
        Inherits ProviderBase

        Private Shared _Instance As Provider
        Private Sub New()
            MyBase.New("BLL", "DTCount")
        End Sub
        Shared Sub New()
            _Instance = New Provider
        End Sub

        Public Shared ReadOnly Property CountService() As DTCountService
            Get
                Return _Instance.GetInstance(Of DTCountService)("DTCountService")
            End Get
        End Property
        Public Shared Function NewDTCount() As IDTCount
            Return _Instance.NewInstance(Of DTCount)("DTCount")
        End Function
    End Class
End Namespace
