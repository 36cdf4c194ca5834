' Declares two tag sources, allhdList and AmlList, whose GetTemplateTag returns Nothing for every
' tag name, so any tag they serve binds to nothing.
Imports System.Web
Imports System.Web.Configuration
Imports Zenvanex.DAL
Imports Zenvanex.BLL

Namespace Analysis.DataBind.Items
Public Class allhdList
    Inherits SysTagBase
    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Return Nothing
    End Function

End Class

Public Class AmlList
    Inherits SysTagBase
    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Return Nothing
    End Function

End Class
End Namespace
