' Exposes one shared provider, built in its shared constructor with the BLL and Script names,
' which supplies new Script objects and the Scripts handler.
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.Activator

Namespace Script
Public Class Provider
    Inherits ProviderBase
    Private Shared _Instance As Provider

    Private Sub New()
        MyBase.New("BLL", "Script")

    End Sub
    Shared Sub New()
        _Instance = New Provider
    End Sub

    Public Shared Function NewScript() As IScript
        Return _Instance.NewInstance(Of Script)("Script")

    End Function

    Public Shared ReadOnly Property Scripts() As Scripts
        Get
            Return _Instance.GetInstance(Of Scripts)("Scripts")
        End Get
    End Property
End Class
End Namespace
