Namespace Site
    Public NotInheritable Class Provider : Inherits ZenvaNex.Activator.ProviderBase

        Private Sub New()
            MyBase.New("Web", "Site")
        End Sub

        ''' <summary>
        ''' Created once with "Web" and "Site"; every shared factory method below delegates to this
        ''' single instance, passing the key it resolves.
        ''' </summary>
        Private Shared _Instance As New Provider

        Private Shared _Provider As IProvider

        Public Shared Function NewUser() As IUser
            Return _Instance.NewInstance(Of IUser)("User")
        End Function

        Public Shared Function GetSiteInfo() As ISiteInfo
            Return _Instance.GetInstance(Of ISiteInfo)("SiteInfo")
        End Function

    End Class
End Namespace
