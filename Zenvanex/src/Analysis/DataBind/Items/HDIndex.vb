' Supplies the HD home page's title and the HD channels that SelectTop(5, …) returns for ShowHome
' = True, with "ID" as its last argument.
Namespace Analysis.DataBind.Items
    Public Class HDIndex
        Inherits SysTagBase
        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            ' Starting from Nothing, an unmatched tag returns Nothing rather than an empty string;
            ' GetTagValue treats both as missing and moves on to its fallbacks.
            Dim tagValue As Object = Nothing
            Dim sqlWhereList As ArrayList
            Dim sqlWhere As DAL.SqlWhereParam
            Select Case tagName
                Case "Title"
                    tagValue = "高清首页 - " & System.Web.Configuration.WebConfigurationManager.AppSettings("Name") '标题
                Case "HdIndexHdChannels" '首页频道
                    sqlWhereList = New ArrayList
                    sqlWhere = CType(New DAL.SqlWhereParam("ShowHome", True, DAL.SqlWhereType.Equal, DAL.LogicType.AND_), DAL.SqlWhereParam)
                    sqlWhereList.Add(sqlWhere)
                    tagValue = BLL.HDMediaChannels.Provider.HDMediaChannelsService.SelectTop(5, sqlWhereList, "ID")
            End Select
            Return tagValue
        End Function
    End Class
End Namespace
