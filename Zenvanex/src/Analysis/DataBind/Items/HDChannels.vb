' Answers the HD channel list page's tags: a title built from the configured site name, one page
' of HD channels ordered by LastUpdate descending, the current page index and the page count.
Namespace Analysis.DataBind.Items
    Public Class HDChannels
        Inherits SysTagBase

        Private medias As BLL.HDMedia.HDMedias = BLL.HDMedia.Provider.HDMedias
        ''' <summary>
        ''' SelectAllInstance runs each time an instance is constructed.
        ''' </summary>
        Dim AllMedias As DataTable = BLL.HDMedia.Provider.HDMedias.SelectAllInstance()
        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            Select Case tagName
                Case "Title"
                    Return "高清频道 - " & System.Web.Configuration.WebConfigurationManager.AppSettings("Name")
                Case "HDChannels"
                    Dim Order As String = ""
                    ' Both branches give LastUpdate DESC, so Type does not change the order.
                    Select Case Type
                        Case 0
                            Order = "LastUpdate DESC"
                        Case Else
                            Order = "LastUpdate DESC"
                    End Select
                    ' The page size is passed as the literal 12, while ListPageCount uses
                    ' PageSize, which is also 12; change both together or the count will not match
                    ' the pages.
                    Return BLL.HDMediaChannels.Provider.HDMediaChannelsService.GetPageInstance(Page, 12, 0, Order)
                Case "ListPageIndex"
                    Return Page
                Case "ListPageCount"
                    Return BLL.HDMediaChannels.Provider.HDMediaChannelsService.GetPageCount(PageSize)
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Ignores assignments and always reports 12 instead of the base default of 16.
        ''' </summary>
        Public Overrides Property PageSize() As Integer
            Get
                Return 12
            End Get
            Set(ByVal value As Integer)

            End Set
        End Property
    End Class
End Namespace
