' Supplies template values for the all-videos list and shows its page numbers in reverse. The page
' count at 16 items per page is fetched once when the object is built. The Medias and
' ListPageIndex tags both reuse it, so the last internal page is shown as page 1 and returns the
' newest 16 uploads.
Imports System.Web
Imports System.Web.Configuration
Imports Zenvanex.BLL
Imports Zenvanex.DAL

Namespace Analysis.DataBind.Items
Public Class All
    Inherits SysTagBase

    ''' <summary>
    ''' Field initializers run on every construction, so these queries happen before any tag is
    ''' requested.
    ''' </summary>
    Dim medias As HDMedia.HDMedias = HDMedia.Provider.HDMedias
    Dim AllMedias As DataTable = HDMedia.Provider.HDMedias.SelectAllInstance
    Dim pageCount As Integer = Media.Provider.Medias.GetPageCount(16, Nothing)

    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Select Case tagName
            Case "Title"
                Return "所有视频 -" + WebConfigurationManager.AppSettings("Name")
            Case "Medias"
                Dim order As String = ""


                Select Case Me.Type
                    Case 0
                        order = "UploadDate"
                    Case Else
                        order = "UploadDate"
                End Select
                ' Example: with pageCount 5, Page 5 returns the newest 16 through SelectTop. Pages
                ' 1 to 4 go through GetPageInstance, ordered by UploadDate with no DESC.
                If (Page = pageCount) Then
                    Return Media.Provider.Medias.SelectTop(16, "UploadDate DESC")
                Else
                    Return Media.Provider.Medias.GetPageInstance(Page, 16, pageCount, order)

                End If

            Case "ListPageIndex"
                ' Reverses the numbering: with pageCount 5, Page 5 gives 1 and Page 1 gives 5.
                Return pageCount - Page + 1
            Case "ListPageCount"
                Return Media.Provider.Medias.GetPageCount(16, Nothing)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Reports 12, while the queries here pass 16 directly, so this value does not size them.
    ''' </summary>
    Public Overrides Property PageSize As Integer
        Get
            Return 12
        End Get
        Set(value As Integer)
        End Set
    End Property
End Class
End Namespace
