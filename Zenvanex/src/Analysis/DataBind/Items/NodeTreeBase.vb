' Obsolete item whose GetTemplateTag always returns an empty string, leaving every value to the
' SysTagBase fallbacks.
Namespace Analysis.DataBind.Items
    <Obsolete("已经过时")> _
    Public Class NodeTreeBase
        Inherits SysTagBase
#Region "Overrides"
        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            Return ""
        End Function
#End Region

    End Class
End Namespace
