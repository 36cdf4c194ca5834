' Declares an advertisement with a name, media path, active date range and display duration, plus
' an enumeration of the places an ad can attach to.
Namespace MediaAds
    Public Enum AdsType As Integer
        Defualt
        Channel
        File
    End Enum

    Public Interface IMediaAds

#Region "属性"

        Property ID() As Guid

        Property Name() As String

        Property Type() As Integer

        Property Path() As String

        Property StartDate() As Date

        Property EndDate() As Date

        Property ShowTime() As Integer

#End Region

    End Interface
End Namespace
