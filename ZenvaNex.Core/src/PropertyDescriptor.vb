' Adds extension methods to PropertyDescriptor, each returning one ZenvaNex attribute type taken
' from the descriptor's attribute collection. Object.ToXml uses XmlAttribute to decide how each
' property is serialised. The three methods share one pattern, differing only in the requested
' attribute type.
Imports System.ComponentModel

''' <summary>
''' 扩展System.ComponentModel.PropertyDescriptor
''' </summary>
''' <remarks></remarks>
Public Module [PropertyDescriptor]

    ''' <summary>
    ''' 根据属性描述对象，获取XmlAttribute
    ''' </summary>
    ''' <param name="self">属性描述对象</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function XmlAttribute(ByVal self As System.ComponentModel.PropertyDescriptor) As ZenvaNex.ComponentModel.XmlAttribute
        ' The collection is indexed by attribute type; TryCast gives Nothing rather than throwing
        ' when that entry is absent or of another type, so callers must check the result.
        Return TryCast(self.Attributes(GetType(ZenvaNex.ComponentModel.XmlAttribute)), ZenvaNex.ComponentModel.XmlAttribute)
    End Function

    ''' <summary>
    ''' 根据属性描述对象，获取EditAttribute
    ''' </summary>
    ''' <param name="self">属性描述对象</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function EditAttribute(ByVal self As System.ComponentModel.PropertyDescriptor) As ZenvaNex.ComponentModel.EditAttribute
        Return TryCast(self.Attributes(GetType(ZenvaNex.ComponentModel.EditAttribute)), ZenvaNex.ComponentModel.EditAttribute)
    End Function

    ''' <summary>
    ''' 根据属性描述对象，获取WebEditorAttribute
    ''' </summary>
    ''' <param name="self">属性描述对象</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function WebEditorAttribute(ByVal self As System.ComponentModel.PropertyDescriptor) As ZenvaNex.ComponentModel.WebEditorAttribute
        Return TryCast(self.Attributes(GetType(ZenvaNex.ComponentModel.WebEditorAttribute)), ZenvaNex.ComponentModel.WebEditorAttribute)
    End Function

End Module
