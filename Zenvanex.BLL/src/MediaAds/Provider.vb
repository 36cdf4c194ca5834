' Single shared factory for the MediaAds module. The private constructor allows only the shared
' _Instance, which creates MediaAds records and returns the MediaAdsService under fixed string
' keys.
Namespace MediaAds
Public Class Provider
    Inherits Activator.ProviderBase
    Private Sub New()
        MyBase.New("BLL", "MediaAds")
    End Sub
    Private Shared _Instance As New Provider

    Public Shared Function NewMediaAds() As IMediaAds
        Return _Instance.NewInstance(Of MediaAds)("MediaAds")
    End Function

    Public Shared ReadOnly Property MediaAdsService() As MediaAdsService
        Get
            Return _Instance.GetInstance(Of MediaAdsService)("MediaAdsService")
        End Get
    End Property

End Class
End Namespace
