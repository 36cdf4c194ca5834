Namespace MediaChannels
''' <summary>
''' Hands out MediaChannels entities and the channel service through one shared ProviderBase
''' instance set up for the "BLL", "MediaChannels" pair.
''' </summary>
Public Class Provider
    Inherits Activator.ProviderBase

    Private Sub New()
        MyBase.New("BLL", "MediaChannels")
    End Sub

    Private Shared _Instance As New Provider


    Public Shared Function NewMediaChannels() As IMediaChannels
        Return _Instance.NewInstance(Of MediaChannels)("MediaChannels")
    End Function


    Public Shared ReadOnly Property MediaChannelsService() As MediaChannelsService
        Get
            ' GetImgUrl and UpdateFileCountByID lock on the service returned here before setting
            ' its Data.
            Return _Instance.GetInstance(Of MediaChannelsService)("MediaChannelsService")
        End Get
    End Property
End Class
End Namespace
