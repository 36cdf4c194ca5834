Namespace ComponentModel
''' <summary>
''' ToXml places Attribute on the root element, Tag as a child element, and TagAttribute as a
''' name/value child element.
''' </summary>
Public Enum XmlPropertyType
    ''' <summary>
    ''' 属性
    ''' </summary>
    ''' <remarks></remarks>
    Attribute = 1
    ''' <summary>
    ''' 标签
    ''' </summary>
    ''' <remarks>转换为XML中的元素时使用</remarks>
    Tag = 2
    ''' <summary>
    ''' XML标签属性
    ''' </summary>
    ''' <remarks>转换为XML中的属性时使用（配置文件专用）</remarks>
    TagAttribute = 3
End Enum

Public Enum EditTagType
    Normal = 0
    Text = 1
    Password = 2
    Image = 3
    TextArea = 4
    ''' <summary>single-line text</summary>
    TextBox = Text
    ''' <summary>hidden input</summary>
    Hidden = 5
    HiddenField = Hidden
    ''' <summary>read-only display</summary>
    Label = 6
    ''' <summary>no editor</summary>
    None = 7
    ''' <summary>multi-choice</summary>
    CheckBox = 8
End Enum

End Namespace
