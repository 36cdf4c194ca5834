Imports System.Web

''' <summary>
''' Holds the StringsItem list loaded from Strings.config and cached in Application state. The
''' indexer and RemoveByKey match values ignoring case.
''' </summary>
Public Class Strings
    Inherits Xml.XmlInstance(Of StringsItem)
    Implements ICacheInstance


    Private Const _CacheName As String = "Zenvanex.Web.Strings"

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
        ' The constructor is private, so GetInstance is the only creator; it needs a live
        ' HttpContext for MapPath.
        MyBase.New(HttpContext.Current.Server.MapPath("/App_Data/Config/System/Strings.config"))
        ' The XPath "strings" is relative to the document node, so it finds the root element of
        ' that name. If no such element exists, mainNode is Nothing and the loop below throws
        ' NullReferenceException.
        Dim mainNode As System.Xml.XmlNode = Me.XmlDocument.SelectSingleNode(Me.RootNodeName)
        For Each Node As System.Xml.XmlNode In mainNode.ChildNodes
            ' Comments are skipped, and only elements named add in any letter case are read;
            ' whitespace and other nodes fail the name test.
            If Node.NodeType <> System.Xml.XmlNodeType.Comment AndAlso Node.Name.ToLower() = "add" Then
                Dim attribute As System.Xml.XmlAttribute = Node.Attributes("value")
                ' An add element without a value attribute is skipped silently. Duplicate values
                ' are all kept, in file order.
                If attribute IsNot Nothing Then
                    Me.Items.Add(New StringsItem(attribute.Value))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 根节点名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property RootNodeName() As String
        Get
            Return "strings"
        End Get
    End Property

    ''' <summary>
    ''' 缓存Cache的Key
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly Property __CacheName() As String Implements ICacheInstance.CacheName
        Get
            Return _CacheName
        End Get
    End Property

    ''' <summary>
    ''' 根据字符串索引
    ''' </summary>
    Default Public Overloads Property Item(ByVal str As String) As StringsItem
        Get
            ' This is a linear scan comparing lower-cased values, and the first match wins.
            ' Item("ABC") returns the entry whose Value is "abc", and no match returns Nothing.
            Dim result As StringsItem = Nothing
            For Each entry As Object In Me.Items
                If entry.GetType() Is GetType(StringsItem) AndAlso DirectCast(entry, StringsItem).Value.ToLower() = str.ToLower() Then
                    result = DirectCast(entry, StringsItem)
                    Exit For
                End If
            Next
            Return result
        End Get
        Set(ByVal value As StringsItem)
            ' index tracks the position in MyBase.Items, so only the first case-insensitive match
            ' is replaced in place. If nothing matches, the value is not added.
            Dim index As Integer = 0
            For Each pattern As Object In MyBase.Items
                If pattern.GetType() Is GetType(StringsItem) AndAlso DirectCast(pattern, StringsItem).Value.ToLower() = str.ToLower() Then
                    MyBase.Item(index) = value
                    Exit For
                End If
                index += 1
            Next
        End Set
    End Property

    ''' <summary>
    ''' 根据字符串移除
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Public Sub RemoveByKey(ByVal str As String)
        Dim item As StringsItem = Nothing
        ' Only the first case-insensitive match is taken, so duplicates of the same value stay in
        ' the list.
        For Each entry As Object In MyBase.Items
            If entry.GetType() Is GetType(StringsItem) AndAlso DirectCast(entry, StringsItem).Value.ToLower() = str.ToLower() Then
                item = DirectCast(entry, StringsItem)
                Exit For
            End If
        Next
        Me.Items.Remove(item)
    End Sub

#Region " 实例 "

    ''' <summary>
    ''' 用于防止多重访问同时实例(导致出错)的Object对象
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared lockHelper As New Object

    ''' <summary>
    ''' 获取字符串列表
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetInstance() As Strings
        If HttpContext.Current.Application(_CacheName) Is Nothing Then
            SyncLock lockHelper
                ' The second check inside the lock means that when several requests find no entry
                ' at once, only the first to take the lock builds and stores a Strings.
                If HttpContext.Current.Application(_CacheName) Is Nothing Then
                    HttpContext.Current.Application(_CacheName) = New Strings()
                End If
            End SyncLock
        End If
        Return DirectCast(HttpContext.Current.Application(_CacheName), Strings)
    End Function

#End Region

    ''' <summary>
    ''' Unlike the indexer and RemoveByKey, this compares Value exactly, including case. With "abc"
    ''' stored, Contains with "Abc" returns False while Item("Abc") finds the entry.
    ''' </summary>
    Public Shadows Function Contains(ByVal item As StringsItem) As Boolean
        Dim index As Integer = 0, count As Integer = MyBase.Count - 1
        Do While index <= count
            If MyBase.Item(index).Value = item.Value Then
                Return True
            End If
            index += 1
        Loop
        Return False
    End Function


End Class
