Namespace MediaChannels
Public Class Provider
    Inherits Activator.ProviderBase

    Private Sub New()
        MyBase.New("BLL", "MediaChannels")
    End Sub

    Private Shared _Instance As New Provider


    Public Shared Function NewMediaChannels() As IMediaChannels
        Return _Instance.NewInstance(Of MediaChannels)("MediaChannels")
    End Function


    ''' <summary>
    ''' Unlike the ad and album providers, this property calls NewInstance rather than GetInstance,
    ''' with the key "MediaChannelsService".
    ''' </summary>
    Public Shared ReadOnly Property MediaChannelsService() As MediaChannelsService
        Get
            Return _Instance.NewInstance(Of MediaChannelsService)("MediaChannelsService")
        End Get
    End Property
End Class
End Namespace
