' Supplies only a fixed channel title for the Title tag; any other tag reaches the end of the
' function and returns Nothing.
Imports System.Web
Imports System.Web.Configuration
Namespace Analysis.DataBind.Items
Public Class ChanList
    Inherits SysTagBase
    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Dim arr As New ArrayList
        Select Case tagName
            Case "Title"
                Return "频道"
        End Select
    End Function
End Class
End Namespace
