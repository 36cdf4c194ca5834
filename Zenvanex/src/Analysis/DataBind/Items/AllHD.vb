' Supplies template values for the HD channel list. It uses the same reversed paging as the
' all-videos list, but with 12 items per page from the HD media provider. pageCount is computed
' once at construction from PageSize. The last internal page returns the newest 12 uploads through
' SelectTop instead of a paged query.
Imports System.Web
Imports System.Web.Configuration
Imports System.Collections.ArrayList
Imports Zenvanex.BLL


Namespace Analysis.DataBind.Items
Public Class AllHD

    Inherits SysTagBase
    ''' <summary>
    ''' Me.PageSize resolves to the override below, which returns a constant 12, so the count
    ''' matches the page size used in the queries.
    ''' </summary>
    Dim pageCount As Integer = HDMedia.Provider.HDMedias.GetPageCount(Me.PageSize, Nothing)
    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Select Case tagName
            Case "Title"
                Return "高清频道 - " + WebConfigurationManager.AppSettings("Name")
            Case "HDMedias"
                Dim Order As String = ""

                Select Case Me.Type
                    Case 0
                        Order = "UploadDate"
                    Case Else
                        Order = "UploadDate"
                End Select
                If (Page = pageCount) Then
                    Return HDMedia.Provider.HDMedias.SelectTop(12, "UploadDate DESC")
                Else
                    Return HDMedia.Provider.HDMedias.GetPageInstance(Me.Page, Me.PageSize, Nothing, Order)
                End If
            Case "ListPageIndex"
                ' Example: with pageCount 4, Page 4 gives display index 1.
                Return pageCount - Page + 1
            Case "ListPageCount"
                Return HDMedia.Provider.HDMedias.GetPageCount(Me.PageSize, Nothing)
        End Select
        Return ""
    End Function

    Public Overrides Property PageSize As Integer
        Get
            Return 12
        End Get
        Set(value As Integer)
        End Set
    End Property
End Class

End Namespace
