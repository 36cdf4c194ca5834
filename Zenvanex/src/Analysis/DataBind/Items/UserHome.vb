Namespace Analysis.DataBind.Items
    Public Class UserHome
        Inherits SysTagBase

        Private users As BLL.User.Users = BLL.User.Provider.Users
        ''' <summary>
        ''' Me.ID is the user's ID (a GUID). The user is loaded again for every tag request.
        ''' </summary>
        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            Dim user As BLL.User.User = BLL.User.Provider.NewUser
            ' New Guid throws if Me.ID is Nothing or not in a valid GUID format, so the tag
            ' request fails before any lookup.
            user.ID = New Guid(Me.ID)
            users.Data = user
            users.SelectSingleInstance()

            Select Case tagName
                Case "Title"
                    ' If the Name app setting is missing, AppSettings returns Nothing, which &
                    ' treats as an empty string.
                    Return user.UserName & " 的主页 - " & System.Web.Configuration.WebConfigurationManager.AppSettings("Name")
                Case "User"
                    Return user
                Case "UserMedia"
                    Return BLL.Media.Provider.Medias.GetMediaByUserName(user.UserName)
                Case Else
                    ' Unknown tag names give an empty string rather than Nothing.
                    Return ""
            End Select
        End Function
    End Class
End Namespace
