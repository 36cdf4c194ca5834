Imports Zenvanex.ComponentModel

''' <summary>
''' 过滤字符配置项
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class StringsItem

    Private _Value As String

    ''' <summary>
    ''' 过滤字符
    ''' </summary>
    <EditAttribute(True, "过滤字符", True, EditTagType.TextBox, False)> _
    Public Property Value() As String
        Get
            Return Me._Value
        End Get
        Set(ByVal value As String)
            Me._Value = value
        End Set
    End Property

    ''' <summary>
    ''' An empty string rather than Nothing, so ToString writes value="" for a new item.
    ''' </summary>
    Public Sub New()
        Me._Value = String.Empty
    End Sub

    ''' <summary>
    ''' Keeps str unchanged; the Strings constructor passes the attribute text here as read.
    ''' </summary>
    Public Sub New(ByVal str As String)
        Me._Value = str
    End Sub

    ''' <summary>
    ''' 重写为XML格式
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' SecurityElement.Escape turns &, <, >, " and ' into entities, so a value such as a"b is
        ' written as a&quot;b and still reads back as a"b in the Strings constructor.
        Return "<add value=""" & System.Security.SecurityElement.Escape(Me._Value) & """ />"
    End Function

End Class
