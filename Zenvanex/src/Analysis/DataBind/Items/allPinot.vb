' Supplies only a title for the all-videos page, built from fixed text and the site's Name
' setting; any other tag reaches the end of the function and returns Nothing.
Imports System.Web
Imports System.Web.Configuration
Imports Zenvanex.DAL
Imports Zenvanex.BLL
Imports System.Collections.ArrayList


Namespace Analysis.DataBind.Items
Public Class allPinot
    Inherits SysTagBase

    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Select Case tagName
            Case "Title"
                Return "所有视频 -" + WebConfigurationManager.AppSettings("Name")

        End Select
    End Function
End Class
End Namespace
