' Lazily builds one shared channel to the remote service, with message size and reader limits
' raised to the maximum, at the address taken from application settings, and hands it out through
' Proxy.
Imports System.ServiceModel

Public Class ProviderFactory

    Private Shared _Proxy As ALServer.IServiceWCF
    Private Shared _instance As ProviderFactory = Nothing

    Public Shared ReadOnly Property Proxy() As ALServer.IServiceWCF
        Get
            ' The instance is only a first-use marker: constructing it fills _Proxy, so this must
            ' run before _Proxy is returned.
            If _instance Is Nothing Then _instance = New ProviderFactory
            Return _Proxy
        End Get
    End Property

    Private Sub New()
        Dim myBinding As New BasicHttpBinding
        myBinding.MaxBufferSize = Integer.MaxValue
        myBinding.MaxBufferPoolSize = Integer.MaxValue
        myBinding.ReaderQuotas = Xml.XmlDictionaryReaderQuotas.Max
        myBinding.MaxReceivedMessageSize = Integer.MaxValue
        Dim myEndpoint As New EndpointAddress(My.MySettings.Default.ServerAddress)
        _Proxy = ChannelFactory(Of ALServer.IServiceWCF).CreateChannel(myBinding, myEndpoint)
    End Sub

End Class
