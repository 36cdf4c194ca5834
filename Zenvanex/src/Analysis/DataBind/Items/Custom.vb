' Answers every template tag with an empty string.
Namespace Analysis.DataBind.Items
Public Class Custom
    Inherits SysTagBase
    Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Return ""
    End Function

End Class
End Namespace
