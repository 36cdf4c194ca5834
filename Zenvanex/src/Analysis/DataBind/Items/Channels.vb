' Supplies template values for the all-channels list: a title, one page of channels ordered by
' LastUpdate descending, and the current page number and page count. Unlike the media lists, the
' numbering here is not reversed. The query and the count both use a PageSize of 16.
Imports System.Web
Imports System.Web.Configuration
Imports Zenvanex.BLL
Imports Zenvanex.DAL

Namespace Analysis.DataBind.Items
Public Class Channels
    Inherits SysTagBase

    ''' <summary>
    ''' Field initializers run on each construction, so the HD media table is loaded before any tag
    ''' is requested.
    ''' </summary>
    Dim medias As HDMedia.HDMedias = HDMedia.Provider.HDMedias
    Dim AllMedias As DataTable = HDMedia.Provider.HDMedias.SelectAllInstance

    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Select Case tagName
            Case "Title"
                Return "所有频道 - " + WebConfigurationManager.AppSettings("Name")
            Case "Channels"
                Dim Order As String = ""


                Select Case Me.Type
                    Case 0
                        Order = "LastUpdate DESC"
                    Case Else
                        Order = "LastUpdate DESC"
                End Select

                Dim RecordCount As Integer
                Return MediaChannels.Provider.MediaChannelsService.GetPageInstance(Me.Page, Me.PageSize, RecordCount, Order)
            Case "ListPageIndex"
                Return Me.Page
            Case "ListPageCount"
                Return MediaChannels.Provider.MediaChannelsService.GetPageCount(Me.PageSize, Nothing)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Fixed at 16; assignments are ignored.
    ''' </summary>
    Public Overrides Property PageSize As Integer
        Get
            Return 16
        End Get
        Set(value As Integer)
        End Set
    End Property
End Class
End Namespace
