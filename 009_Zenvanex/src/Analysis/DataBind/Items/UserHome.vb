Namespace Analysis.DataBind.Items
    Public Class UserHome
        Inherits SysTagBase

        ''' <summary>
        ''' Returns no tags itself, so every name resolves through base fallbacks.
        ''' </summary>
        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            Return ""
        End Function
    End Class
End Namespace
