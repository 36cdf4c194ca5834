Imports System.Xml
Imports System.Web

Public NotInheritable Class Provider
    Implements ZenvaNex.Web.Site.IProvider

    Private _Name As String
    Private _Assembly As String


    <ComponentModel.EditAttribute(True, "链接库", True, ComponentModel.EditTagType.TextBox, False)>
    Public Property Assembly() As String Implements ZenvaNex.Web.Site.IProvider.Assembly
        Get
            Return _Assembly
        End Get
        Set(ByVal value As String)
            _Assembly = value
        End Set
    End Property

    <ComponentModel.EditAttribute(True, "名称", True, ComponentModel.EditTagType.TextBox, False)>
    Public Property Name() As String Implements ZenvaNex.Web.Site.IProvider.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Sub New(ByVal n As String, ByVal a As String)
        _Name = n
        _Assembly = a
    End Sub

    ''' <summary>
    ''' Produces the same add element, with name and assembly attributes, that the Providers
    ''' constructor reads back from the config file.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "<add name=""" + _Name + """ assembly=""" + _Assembly + """ />"
    End Function

End Class

''' <summary>
''' Keeps the Provider entries from the providers config file as one shared object per web
''' application, reached only through GetInstance.
''' </summary>
Public NotInheritable Class Providers : Inherits Xml.XmlInstance(Of Provider) : Implements ICacheInstance

    Private Const _CacheName As String = "Zenvanex.Web.Providers"

    ''' <summary>
    ''' Needs HttpContext.Current to map the path, so it must be built inside a request; the base
    ''' constructor loads the file before the root node is read here.
    ''' </summary>
    Private Sub New()
        MyBase.New(HttpContext.Current.Server.MapPath("/App_Data/Config/System/Providers.config"))
        Dim xmlRoot As XmlNode = XmlDocument.SelectSingleNode(RootNodeName)
        For Each ele As XmlNode In xmlRoot.ChildNodes
            ' Comment nodes are skipped and the element name is compared in lower case, so "Add"
            ' also counts; an entry lacking either attribute is dropped without error.
            If ele.NodeType <> XmlNodeType.Comment AndAlso ele.Name.ToLower() = "add" Then
                Dim name As XmlAttribute = ele.Attributes("name")
                Dim assembly As XmlAttribute = ele.Attributes("assembly")
                If name IsNot Nothing AndAlso assembly IsNot Nothing Then
                    Items.Add(New Provider(name.Value, assembly.Value))
                End If
            End If
        Next
    End Sub

    Public Overrides ReadOnly Property RootNodeName() As String
        Get
            Return "providers"
        End Get
    End Property

    Public ReadOnly Property CacheName() As String Implements ICacheInstance.CacheName
        Get
            Return _CacheName
        End Get
    End Property

    Default Public Property Item(ByVal name As String) As Provider
        Get
            Dim p As Provider = Nothing
            For Each obj As Object In Items
                ' Both names are lowercased, so "Main" matches "main"; with duplicate names the
                ' first entry wins, and Nothing is returned when none matches.
                If obj.[GetType]() Is GetType(Provider) AndAlso DirectCast(obj, Provider).Name.ToLower() = name.ToLower() Then
                    p = DirectCast(obj, Provider)
                    Exit For
                End If
            Next
            Return p
        End Get
        Set(ByVal value As Provider)
            ' Replaces the first matching entry in place; when no name matches, nothing is added.
            For Each obj As Object In Items
                If obj.[GetType]() Is GetType(Provider) AndAlso DirectCast(obj, Provider).Name.ToLower() = name.ToLower() Then
                    Items(Items.IndexOf(DirectCast(obj, Provider))) = value
                    Exit For
                End If
            Next
        End Set
    End Property

    Public Sub RemoveByKey(ByVal name As String)
        Dim p As Provider = Nothing
        ' A name of Nothing throws on ToLower here; when nothing matches, p stays Nothing and that
        ' is what Items.Remove receives.
        For Each obj As Object In Items
            If obj.[GetType]() Is GetType(Provider) AndAlso DirectCast(obj, Provider).Name.ToLower() = name.ToLower() Then
                p = DirectCast(obj, Provider)
                Exit For
            End If
        Next
        Items.Remove(p)
    End Sub

    ''' <summary>
    ''' Creates the lock object before any call to GetInstance can use it.
    ''' </summary>
    Shared Sub New()
        lockHelper = New Object()
    End Sub

    Private Shared lockHelper As Object
    Public Shared Function GetInstance() As Providers

        ' The outer check avoids taking the lock once the instance exists; the inner check makes
        ' two racing requests build only one Providers, which then lives in Application state
        ' under _CacheName.
        If HttpContext.Current.Application(_CacheName) Is Nothing Then
            SyncLock lockHelper
                If HttpContext.Current.Application(_CacheName) Is Nothing Then
                    HttpContext.Current.Application(_CacheName) = New Providers()
                End If
            End SyncLock
        End If
        Return DirectCast(HttpContext.Current.Application(_CacheName), Providers)

    End Function

End Class
