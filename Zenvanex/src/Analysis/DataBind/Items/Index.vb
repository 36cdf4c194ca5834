' Supplies the home page's title and the featured channels that SelectTop(11, …) returns for
' IsBest = True, with "ID" as its last argument.
Namespace Analysis.DataBind.Items
    Public Class Index
        Inherits SysTagBase

        Private Medias As BLL.Media.Medias = BLL.Media.Provider.Medias
        Private HDMedias As BLL.HDMedia.HDMedias = BLL.HDMedia.Provider.HDMedias
        ''' <summary>
        ''' SelectAllInstance runs each time an instance is constructed.
        ''' </summary>
        Dim AllMedias As DataTable = BLL.Media.Provider.Medias.SelectAllInstance()


        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            Select Case tagName
                Case "Title"
                    Return "首页 - " & System.Web.Configuration.WebConfigurationManager.AppSettings("Name")
                Case "IndexChannels" '首页频道
                    Dim sqlWhereList As New ArrayList
                    Dim sqlWhere As New DAL.SqlWhereParam("IsBest", True, DAL.SqlWhereType.Equal, DAL.LogicType.AND_)
                    sqlWhereList.Add(sqlWhere)
                    ' The count 11 here is separate from PageSize, which stays at the base default
                    ' of 16.
                    Return BLL.MediaChannels.Provider.MediaChannelsService.SelectTop(11, sqlWhereList, "ID")
                Case Else
                    Return ""
            End Select
        End Function

    End Class
End Namespace
