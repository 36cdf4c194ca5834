' Loads cache settings from an XML config file into a list of CachableConfig entries, and keeps
' one loaded copy per web application in Application state. GetInstance builds the collection on
' the first call. The constructor walks the root element's "add" children and turns each complete
' one into a CachableConfig. Lookups by key compare lowercased strings and stop at the first
' match. CachableConfig holds one entry's values and supplies a default folder date format when
' none was given.
Namespace Analysis.DataBind
''' <summary>
''' CachableConfig
''' </summary>
Public Class CachableConfigs
    Inherits Xml.XmlInstance(Of CachableConfig)

    Private Const _CacheName As String = "Zenvanex.Output.CachableConfig"
    Private Shared SYSTEM_CONFIG_PATH As String = "/App_Data/Config/System/"
    Private Shared lockHelper = New Object
    Private Sub New()
        ' Needs a current HttpContext: MapPath turns the virtual folder into a disk path and the
        ' file name is appended, giving a path ending in
        ' "/App_Data/Config/System/CachableConfigs.config".
        MyBase.New(System.Web.HttpContext.Current.Server.MapPath(SYSTEM_CONFIG_PATH) & "CachableConfigs.config")
        Dim rootNode As Global.System.Xml.XmlNode = XmlDocument.SelectSingleNode(Me.RootNodeName)
        For Each node As Global.System.Xml.XmlNode In rootNode.ChildNodes
            ' Comment nodes and any element whose name is not "add" in any letter case are
            ' skipped.
            If node.NodeType = Global.System.Xml.XmlNodeType.Comment OrElse node.Name.ToLower <> "add" Then
                Continue For
            End If
            Dim attrKey As Global.System.Xml.XmlAttribute = node.Attributes("key")
            Dim attrCachable As Global.System.Xml.XmlAttribute = node.Attributes("cachable")
            Dim attrHtmlPath As Global.System.Xml.XmlAttribute = node.Attributes("htmlpath")
            Dim attrExtension As Global.System.Xml.XmlAttribute = node.Attributes("extension")
            Dim attrplayerfolderformat As Global.System.Xml.XmlAttribute = node.Attributes("playerfolderformat")

            ' Only playerfolderformat is optional; a node missing any of the other four attributes
            ' is dropped without error.
            If Not attrKey Is Nothing AndAlso Not attrCachable Is Nothing AndAlso Not attrHtmlPath Is Nothing AndAlso Not attrExtension Is Nothing Then
                Dim playerfolderformat As String = ""
                If Not attrplayerfolderformat Is Nothing Then
                    playerfolderformat = attrplayerfolderformat.Value
                End If
                ' CBool accepts "True" or "False" in any case; any other cachable text throws and
                ' stops the whole load.
                Me.Items.Add(New CachableConfig(attrKey.Value, CBool(attrCachable.Value), attrHtmlPath.Value, attrExtension.Value, playerfolderformat))
            End If
        Next
    End Sub
    Public Overrides ReadOnly Property RootNodeName As String
        Get
            Return "CachableConfigs"
        End Get
    End Property
    Private ReadOnly Property CacheName As String
        Get
            Return _CacheName
        End Get
    End Property
    Public Shared Function GetInstance() As CachableConfigs
        Dim CNGUID As String = _CacheName
        ' A new collection is built only while the Application slot is empty; later calls reuse
        ' the stored object, so file edits are not seen until that slot is cleared.
        If System.Web.HttpContext.Current.Application(CNGUID) Is Nothing Then
            SyncLock lockHelper
                System.Web.HttpContext.Current.Application(CNGUID) = New CachableConfigs()
            End SyncLock
        End If
        Return CType(System.Web.HttpContext.Current.Application(CNGUID), CachableConfigs)
    End Function

    ''' <summary>
    ''' Get returns Nothing when no key matches; Set replaces the first match in place and does
    ''' nothing when none matches, so it never adds entries.
    ''' </summary>
    Default Public Overloads Property Item(ByVal key As String) As CachableConfig
        Get
            Dim _returnValue As CachableConfig = Nothing
            For Each _item As Object In Me.Items
                ' The exact type test means a subclass of CachableConfig in Items never matches.
                If _item.GetType Is GetType(CachableConfig) AndAlso CType(_item, CachableConfig).Key.ToLower.Equals(key.ToLower) Then
                    _returnValue = _item
                    Exit For
                End If
            Next
            Return _returnValue
        End Get
        Set(ByVal value As CachableConfig)
            For i As Integer = 0 To Me.Items.Count - 1
                Dim _item As Object = Me.Items(i)
                If _item.GetType Is GetType(CachableConfig) AndAlso CType(_item, CachableConfig).Key.ToLower.Equals(key.ToLower) Then
                    Me.Items(i) = value
                    Exit For
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Only the first entry with a matching key is removed; when none matches, Remove is passed
    ''' Nothing.
    ''' </summary>
    Public Sub RemoveByKey(ByVal key As String)
        Dim hasItem As CachableConfig = Nothing
        For Each _item As Object In Me.Items
            If _item.GetType Is GetType(CachableConfig) AndAlso CType(_item, CachableConfig).Key.ToLower.Equals(key.ToLower) Then
                hasItem = _item
                Exit For
            End If
        Next
        Me.Items.Remove(hasItem)
    End Sub
    ''' <summary>
    ''' Same first-match, case-insensitive search as the default property's getter.
    ''' </summary>
    Public Function GetConfigByKey(ByVal key As String) As CachableConfig
        Dim _returnValue As CachableConfig = Nothing
        For Each _item As Object In Me.Items
            If _item.GetType Is GetType(CachableConfig) AndAlso CType(_item, CachableConfig).Key.ToLower.Equals(key.ToLower) Then
                _returnValue = _item
                Exit For
            End If
        Next
        Return _returnValue
    End Function

End Class
Public Class CachableConfig
    Private _Key As String = ""
    Public Property Key() As String
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property
    Private _Cachable As Boolean = False
    Public Property Cachable() As Boolean
        Get
            Return _Cachable
        End Get
        Set(ByVal value As Boolean)
            _Cachable = value
        End Set
    End Property
    Private _HtmlPath As String = ""
    Public Property HtmlPath() As String
        Get
            Return _HtmlPath
        End Get
        Set(value As String)
            _HtmlPath = value
        End Set
    End Property
    Private _Extension As String = ""
    Public Property Extension() As String
        Get
            Return _Extension
        End Get
        Set(value As String)
            _Extension = value
        End Set
    End Property
    Private _PlayerFolderFormat As String = ""
    Public Property PlayerFolderFormat() As String
        Get
            ' An empty stored format falls back to "yyyyMMdd", which gives eight digits in year,
            ' month, day order.
            If "" = _PlayerFolderFormat Then
                Return "yyyyMMdd"
            End If
            Return _PlayerFolderFormat
        End Get
        Set(value As String)
            _PlayerFolderFormat = value
        End Set
    End Property
    Public Sub New(ByVal key As String, ByVal cachable As Boolean, ByVal htmlpath As String, ByVal extension As String, ByVal playerfolderformat As String)
        _Key = key
        _Cachable = cachable
        _HtmlPath = htmlpath
        _Extension = extension
        _PlayerFolderFormat = playerfolderformat
    End Sub
    Public Overrides Function ToString() As String
        ' Writes the stored format, not the getter's default, so an empty format appears as
        ' playerfolderformat="" while the Boolean appears as True or False.
        Return "<add key=""" & _Key & """ cachable=""" & _Cachable & """ htmlpath=""" & _HtmlPath & """ extension=""" & _Extension & """ playerfolderformat=""" & _PlayerFolderFormat & """ />"
    End Function

End Class
End Namespace
