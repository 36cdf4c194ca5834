' Holds the single Server provider, built once with the BLL and Server keys, which creates Server
' records and returns the shared Servers collection.
Imports ZenvaNex.Activator

Namespace Server
    Public Class Provider : Inherits ZenvaNex.Activator.ProviderBase

		Shared _Instance As New Provider

		Private Sub New()
			MyBase.New("BLL", "Server")
		End Sub


		Public Shared Function NewServer() As IServer
			Return _Instance.NewInstance(Of Server)("Server")
		End Function

		Public Shared ReadOnly Property Servers() As Servers
			Get
				Return _Instance.GetInstance(Of Servers)("Servers")
			End Get
		End Property
    End Class
End Namespace
