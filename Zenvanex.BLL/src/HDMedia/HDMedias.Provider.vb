' Exposes one shared Provider, built by the shared constructor with ("BLL", "HDMedia"), through
' which callers get fresh HDMedia records and the HDMedias service by name from ProviderBase.
Namespace HDMedia
    Public Class Provider
        Inherits ZenvaNex.Activator.ProviderBase

        Private Shared _Instance As Provider

        Private Sub New()
            MyBase.New("BLL", "HDMedia")
        End Sub

        Shared Sub New()
            _Instance = New Provider
        End Sub

        Public Shared Function NewHDMedia() As BLL.Media.IMedia
            Return _Instance.NewInstance(Of HDMedia)("HDMedia")
        End Function

        Public Shared ReadOnly Property HDMedias() As HDMedias
            Get
                Return _Instance.GetInstance(Of HDMedias)("HDMedias")
            End Get
        End Property

    End Class

End Namespace
