' Binds a generic collection to an XML file. The protected constructor loads the file and keeps
' its path, and Write rebuilds the whole file from the collection's items through RenderContents.
' Subclasses pass the path and may override RootNodeName and RenderContents. The loaded
' XmlDocument is not consulted when writing.
Imports System.Xml
Namespace Xml
Public Class XmlInstance(Of T)
    Inherits System.Collections.ObjectModel.Collection(Of T)

    Private _Path As String
    Private _XmlDocument As XmlDocument


    '将构造函数私有化，禁止非授权访问
    Private Sub New()

    End Sub

    '根据提供的文件路径，构建XML对象
    Protected Sub New(ByVal filePath As String)


        _Path = filePath
        _XmlDocument = New XmlDocument
        ' Load throws if the file is missing or not well-formed XML, so construction fails.
        _XmlDocument.Load(_Path)
    End Sub

    Public Overridable ReadOnly Property RootNodeName() As String
        Get
            ' Uses the runtime type, so a subclass named SiteConfig writes root "siteconfig"; the
            ' generic class itself would give "xmlinstance`1".
            Return Me.GetType.Name.ToLower
        End Get
    End Property

    '提供部分共用属性
    ''' <summary>
    ''' 获取 System.Xml.XmlDocument 对象
    ''' </summary>
    Protected ReadOnly Property XmlDocument() As XmlDocument
        Get
            Return _XmlDocument
        End Get
    End Property


    '输出方法
    '写入XML的方法
    Sub Write()
        '获取XML内容
        Dim content As New System.Text.StringBuilder
        content.AppendLine("<?xml version=""1.0"" encoding=""utf-8"" ?>")
        RenderContents(content)

        '文件流操作
        Using fs As New System.IO.FileStream(_Path, IO.FileMode.Create, IO.FileAccess.Write)
            ' Encoding.UTF8.GetBytes emits no byte order mark, only the encoded text.
            Dim fbyte As Byte() = Text.Encoding.UTF8.GetBytes(content.ToString)
            fs.Write(fbyte, 0, fbyte.Length)
            fs.Close()
        End Using

    End Sub

    ''' <summary>
    ''' 处理集合输出XML的格式
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <remarks></remarks>
    Overridable Sub RenderContents(ByVal writer As Text.StringBuilder)
        writer.AppendLine("<" & RootNodeName & ">")
        For Each item As T In Me.Items
            writer.AppendLine(item.ToString)
        Next
        writer.AppendLine("</" & RootNodeName & ">")
    End Sub

    Public Shared Function GetInstance() As XmlInstance(Of T)
        ' The private parameterless constructor loads no file, leaving the path and document
        ' unset.
        Return New XmlInstance(Of T)
    End Function

End Class
End Namespace
