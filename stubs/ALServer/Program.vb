' AL_Server stand-in: the console host of ServiceWCF, a small replacement of the AL_Server WCF
' service that JALREVIA's ProviderFactory dials (BasicHttpBinding, http://127.0.0.1:8088/AL_Server).
' Start: MONO_IOMAP=all mono AL_Server.exe [address]
Imports System.Configuration
Imports System.ServiceModel

Public Module Program

    Sub Main(ByVal args As String())
        Dim address As String = If(args.Length > 0, args(0), ConfigurationManager.AppSettings("Address"))
        ServiceWCF.ConnectionString = ConfigurationManager.ConnectionStrings("LocalSqlServer").ConnectionString
        Start(address)
        Console.WriteLine("AL_Server listening on " & address)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Opens the service at the address with the binding ProviderFactory uses.</summary>
    Public Function Start(ByVal address As String) As ServiceHost
        Dim binding As New BasicHttpBinding
        binding.MaxBufferSize = Integer.MaxValue
        binding.MaxBufferPoolSize = Integer.MaxValue
        binding.ReaderQuotas = Xml.XmlDictionaryReaderQuotas.Max
        binding.MaxReceivedMessageSize = Integer.MaxValue
        Dim host As New ServiceHost(GetType(ServiceWCF))
        host.AddServiceEndpoint(GetType(JALREVIA.ALServer.IServiceWCF), binding, address)
        host.Open()
        Return host
    End Function

End Module
