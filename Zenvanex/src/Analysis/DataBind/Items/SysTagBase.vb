' Base for every page item: subclasses answer tags in GetTemplateTag, and GetTagValue layers
' fallbacks and defaults over that.
Namespace Analysis.DataBind.Items
Public MustInherit Class SysTagBase
    Implements ISysTag
    Public MustOverride Function GetTemplateTag(ByVal tagName As String) As Object
    ''' <summary>
    ''' Order: the item's own GetTemplateTag, then Common.GetValue, then the built-in ID, Type and
    ''' Page. A result counts as missing only when it is Nothing or an empty string, so 0 or an
    ''' empty DataTable is kept. E.g. with Page = 3, the tag "Page" on SysCommon gives 3 unless
    ''' Common.GetValue returns something non-empty. Nothing is finally turned into an empty string,
    ''' so this method never returns Nothing.
    ''' </summary>
    Public Function GetTagValue(ByVal tagName As String) As Object Implements ISysTag.GetTagValue
        Dim t As Object = Nothing
        t = GetTemplateTag(tagName)
        If t Is Nothing OrElse (TypeOf t Is String AndAlso t = "") Then
            t = Common.GetValue(tagName)
        End If
        If t Is Nothing OrElse (TypeOf t Is String AndAlso t = "") Then
            Select Case tagName
                Case "ID"
                    t = ID
                Case "Type"
                    t = Type
                Case "Page"
                    t = Page
            End Select
        End If
        If t Is Nothing Then
            t = ""
        End If
        Return t
    End Function

    Public Property ID() As String Implements ISysTag.ID

    Public Property Page() As Integer Implements ISysTag.Page

    Public Property Type() As Integer Implements ISysTag.Type

    Private _PageSize As Integer = 0
    ''' <summary>
    ''' Zero means unset: the getter turns 0 into 16 and stores it, so setting 0 restores the
    ''' default, while any other value, negative included, is returned unchanged.
    ''' </summary>
    Public Overridable Property PageSize() As Integer Implements ISysTag.PageSize
        Get
            If _PageSize = 0 Then
                _PageSize = 16
            End If
            Return _PageSize
        End Get
        Set(ByVal value As Integer)
            _PageSize = value
        End Set
    End Property
End Class
End Namespace
