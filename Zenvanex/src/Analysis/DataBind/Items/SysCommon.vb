' Item with no tags of its own; all values come from the SysTagBase fallbacks.
Namespace Analysis.DataBind.Items
    Public Class SysCommon
        Inherits SysTagBase

        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            Return ""
        End Function
    End Class
End Namespace
