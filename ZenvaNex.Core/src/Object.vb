' Serialises an object's properties into an XML string, driven by the ZenvaNex XmlAttribute that
' each property descriptor carries. The three shorter ToXml overloads fill in defaults (an empty
' tag-name array and the runtime type name as root) and delegate to the four-argument overload.
' Each property whose attribute reports Xmlable is rendered according to its XmlPropertyType: as
' an attribute on the root, as a child element, or as a key/value element. A non-empty
' PropertyName replaces the property's own name, and every value is escaped by EscapeXmlValue.
Imports System.ComponentModel
Imports ZenvaNex.ComponentModel
Imports System.Text

''' <summary>
''' 扩展System.Object类型
''' </summary>
''' <remarks></remarks>
Public Module [Object]

    ''' <summary>将目标对象转换为XML字符串，根标签以参数对象的类名ToString为准</summary>
    ''' <param name="self">目标对象</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToXml(ByVal self As Object) As String
        ' The root tag is the short Name of the runtime type, without its namespace; self must not
        ' be Nothing, since GetType is called on it.
        Return ToXml(self, New String() {}, self.GetType.Name)
    End Function

    ''' <summary>将目标对象转换为XML字符串，根标签以参数对象的类名ToString为准</summary>
    ''' <param name="self">目标对象</param>
    ''' <param name="tagName">默认为add，值为从第一位开始：添加标签名称，标签属性，标签属性值。该参数为参考值，如果提供的数量不够也并不会发生错误，只是系统默认用add补齐</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToXml(ByVal self As Object, ByVal tagName() As String) As String
        Return ToXml(self, tagName, self.GetType.Name)
    End Function

    ''' <summary>将目标对象转换为XML字符串，根标签以参数对象的类名ToString为准</summary>
    ''' <param name="self">目标对象</param>
    ''' <param name="rootName">根标签名称</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
   Public Function ToXml(ByVal self As Object, ByVal rootName As String) As String
        Return ToXml(self, New String() {}, rootName)
    End Function

    ''' <summary>将目标对象转换为XML字符串</summary>
    ''' <param name="self">目标对象</param>
    ''' <param name="tagName">默认为add，值为从第一位开始：添加标签名称，标签属性，标签属性值。该参数为参考值，如果提供的数量不够也并不会发生错误，只是系统默认用add补齐</param>
    ''' <param name="rootName">根标签名称</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
 Public Function ToXml(ByVal self As Object, ByVal tagName() As String, ByVal rootName As String) As String
        ' TypeDescriptor reads the instance's properties, and output follows the order of this
        ' collection.
        Dim Properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(self)
        ' attr collects the text placed inside the root start tag, and str1 collects the child
        ' element lines.
        Dim attr As String = ""
        Dim str1 As New StringBuilder
        For Each prp As System.ComponentModel.PropertyDescriptor In Properties
            ' Read through the XmlAttribute extension in the PropertyDescriptor module.
            Dim xmlAttr As ZenvaNex.ComponentModel.XmlAttribute = prp.XmlAttribute
            If xmlAttr.Xmlable Then
                Select Case xmlAttr.PropertyType
                    Case XmlPropertyType.Attribute
                        ' With an empty PropertyName, a property Title holding A&B adds `
                        ' Title="A&amp;B"` to the root.
                        If xmlAttr.PropertyName = "" Then
                            attr = attr & " " & prp.Name & "=""" & EscapeXmlValue(prp.GetValue(self)) & """"
                        Else
                            attr = attr & " " & xmlAttr.PropertyName & "=""" & EscapeXmlValue(prp.GetValue(self)) & """"
                        End If
                    Case XmlPropertyType.Tag
                        If xmlAttr.PropertyName = "" Then
                            str1.AppendLine("<" & prp.Name & ">" & EscapeXmlValue(prp.GetValue(self)) & "</" & prp.Name & ">")
                        Else
                            str1.AppendLine("<" & xmlAttr.PropertyName & ">" & EscapeXmlValue(prp.GetValue(self)) & "</" & xmlAttr.PropertyName & ">")
                        End If
                    Case XmlPropertyType.TagAttribute
                        ' Fewer than three names replaces the whole array rather than padding it,
                        ' so {"item","name"} still yields add/key/value; a property Port holding
                        ' 80 then renders as <add key="Port" value="80"/>.
                        If tagName.Length < 3 Then
                            tagName = {"add", "key", "value"}
                        End If
                        If xmlAttr.PropertyName = "" Then
                            str1.AppendLine("<" & tagName(0) & " " & tagName(1) & "=""" & prp.Name & """ " & _
                                            tagName(2) & "=""" & EscapeXmlValue(prp.GetValue(self)) & """/>")
                        Else
                            str1.AppendLine("<" & tagName(0) & " " & tagName(1) & "=""" & xmlAttr.PropertyName & """ " & _
                                            tagName(2) & "=""" & EscapeXmlValue(prp.GetValue(self)) & """/>")
                        End If

                End Select
            End If
        Next

        ' The root carries the collected attributes. With child elements it is written as an
        ' element around them; otherwise it is self-closing. With neither, an empty string is
        ' returned.
        If Not String.IsNullOrEmpty(str1.ToString) Then
            ' str1 already ends with a line break from AppendLine, so the extra vbCrLf leaves an
            ' empty line before the closing tag.
            Return "<" & rootName & attr & ">" & vbCrLf & _
                   str1.ToString & vbCrLf & _
                   "</" & rootName & ">"
        ElseIf Not String.IsNullOrEmpty(attr) Then
            Return "<" & rootName & attr & "/>"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Convert.ToString turns Nothing into an empty string, and SecurityElement.Escape replaces
    ''' &lt;, &gt;, &amp;, " and ' with entity references.
    ''' </summary>
    Private Function EscapeXmlValue(ByVal value As Object) As String
        Return System.Security.SecurityElement.Escape(Convert.ToString(value))
    End Function


End Module
