' Stores a user's saved video entries in DT_Pack and handles the operations on them. Pack is one
' row whose eight properties map to Data indices 0 to 7, matching Columns. Packs keeps a lazily
' created Pack as its Data. It lists a user's entries and inserts an entry only when Url is
' non-empty. It also checks for an existing entry by user, MediaID and IsHD together. Provider is
' the single shared entry point for new Pack objects and the Packs handler.
Imports System.ComponentModel
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Imports ZenvaNex.Activator


Namespace Pack
Public Class Pack
    Inherits Zenvanex.DAL.DataBase
    Implements IPack
#Region "私有变量"
    Dim _ID As Guid

    Dim _UserName As String


    Dim _Tag As String

    Dim _Title As String

    Dim _Url As String

    Dim _CreationDate As DateTime

    Dim _MediaID As Integer


    Dim _IsHd As Boolean

#End Region

#Region "属性"
    ''' <summary>
    ''' Defaults are a new Guid, empty UserName, Tag, Title and Url, and the current time.
    ''' </summary>
    Public Sub New()
        Me.New(Guid.NewGuid, "", "", "", "", Date.Now)
    End Sub

    ''' <summary>
    ''' Fields are set directly, so no setter runs and Updated is not called during construction.
    ''' MediaID and IsHD always start as 0 and False, whatever the other arguments are.
    ''' </summary>
    Public Sub New(ByVal id As Guid, ByVal userName As String, ByVal tag As String, ByVal title As String, ByVal url As String, ByVal createDate As DateTime)
        _ID = id
        _UserName = userName
        _Tag = tag
        _Title = title
        _Url = url
        _CreationDate = createDate
        _MediaID = 0
        _IsHd = False
    End Sub
    <Data(0, DataType.Guid)> _
    <Edit(True, "收藏ID", True)> _
    Public Property ID() As Guid Implements IPack.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
            Updated(0)
        End Set
    End Property
    <Data(1)> _
    <Edit(True, "创建时间", True)> _
    Public Property CreationDate() As DateTime Implements IPack.CreationDate
        Get
            Return _CreationDate
        End Get
        Set(ByVal value As DateTime)
            _CreationDate = value
            Updated(1)
        End Set
    End Property
    <Data(2)> _
    <Edit(True, "标签", True)> _
    Public Property Tag() As String Implements IPack.Tag
        Get
            Return _Tag
        End Get
        Set(ByVal value As String)
            _Tag = value
            Updated(2)
        End Set
    End Property

    <Data(3)> _
    <Edit(True, "标题", True)> _
    Public Property Title() As String Implements IPack.Title
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
            Updated(3)
        End Set
    End Property
    <Edit(True, "地址", True)> _
    <Data(4)> _
    Public Property Url() As String Implements IPack.Url
        Get
            Return _Url
        End Get
        Set(ByVal value As String)
            _Url = value
            Updated(4)
        End Set
    End Property
    <Data(5)> _
    <Edit(True, "用户名", True)> _
    Public Property UserName() As String Implements IPack.UserName
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
            Updated(5)
        End Set
    End Property
#End Region

#Region "数据库属性"
    ''' <summary>
    ''' Eight matches Data indices 0 to 7. IsHD (6) and MediaID (7) are declared after this region
    ''' but still count.
    ''' </summary>
    Public Overrides ReadOnly Property Columns() As Integer
        Get
            Return 8
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DT_Pack"
        End Get
    End Property
#End Region
    ''' <summary>
    ''' 视频是否为高清，0为标清，1为高清
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Edit(True, "是否高清", True)> _
    <Data(6)> _
    Public Property IsHD() As Boolean Implements IPack.IsHD
        Get
            Return _IsHd
        End Get
        Set(ByVal value As Boolean)
            _IsHd = value
            Updated(6)

        End Set
    End Property

    <Edit(True, "视频ID", True)> _
    <Data(7)> _
    Public Property MediaID() As Integer Implements IPack.MediaID
        Get
            Return _MediaID
        End Get
        Set(ByVal value As Integer)
            _MediaID = value
            Updated(7)
        End Set
    End Property
End Class
Public Class Packs
    Inherits DAL.InstancesBase

#Region "私有变量"
    Private pack As Pack
#End Region

#Region "属性"
    ''' <summary>
    ''' Creates a blank Pack the first time it is read. Assigning anything other than a Pack throws
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Property Data() As DAL.IData
        Get
            If Me.pack Is Nothing Then
                Me.pack = New Pack
            End If
            Return CType(Me.pack, DAL.IData)
        End Get
        Set(ByVal value As DAL.IData)
            Me.pack = CType(value, Pack)
        End Set
    End Property

    ''' <summary>
    ''' 获取所有视频收藏
    ''' </summary>
    ''' <param name="userName">用户名</param>
    ''' <remarks></remarks>
    Public Function GetParksByUserName(ByVal userName As String) As DataTable
        ' A fresh Pack is passed to Selects as the entity describing which table and columns to
        ' read. The UserName filter only uses the parameter list.
        Dim p As New Pack
        Dim arr As New ArrayList
        Dim para As New DAL.SqlWhereParam("UserName", userName, DAL.SqlWhereType.Equal, DAL.LogicType.And)
        arr.Add(para)
        Return Me.sqlOp.Selects(p, arr, 0)

    End Function

    Public Overrides Sub WriteLog(ByVal idate As DAL.IData, ByVal type As DAL.LogType, Optional ByVal where As String = "")
        BLL.Log.Provider.Logs.Write(idate, type, where)
    End Sub

    ''' <summary>
    ''' Inserts a Pack and reports success. Expects idata to be a Pack with Url set. An empty Url
    ''' returns False before anything is written.
    ''' </summary>
    Public Function CreateInstance(ByVal idata As DAL.IData) As Boolean
        Dim pack As Pack = CType(idata, Pack)
        If pack.Url.ToString = "" Then
            Return False
        End If
        ' Success means Insert reported more than zero affected rows. Only then is an Insert log
        ' entry written, so a failed insert leaves no log.
        Dim b As Boolean = Me.sqlOp.Insert(idata) > 0
        If b Then
            Me.WriteLog(idata, DAL.LogType.Insert)
        End If
        Return b
    End Function

    ''' <summary>
    ''' All three conditions must hold for a match. For example, the same user and MediaID 42 with
    ''' IsHD True does not match a saved entry with IsHD False, so a video's HD and standard entries
    ''' count as separate.
    ''' </summary>
    Public Function IsExist(ByVal pack As Pack) As Boolean

        Dim arr As New ArrayList
        Dim para As New DAL.SqlWhereParam("UserName", pack.UserName, DAL.SqlWhereType.Equal, DAL.LogicType.And)
        arr.Add(para)
        para = New DAL.SqlWhereParam("MediaID", pack.MediaID, DAL.SqlWhereType.Equal, DAL.LogicType.And)
        arr.Add(para)
        para = New DAL.SqlWhereParam("IsHD", pack.IsHD, DAL.SqlWhereType.Equal, DAL.LogicType.And)
        arr.Add(para)
        ' True as soon as one or more matching rows come back.
        Dim dt As DataTable = Me.SelectsInstance(arr)

        Dim n As Integer = dt.Rows.Count

        If n > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
End Class


''' <summary>
''' Single shared provider for this module, created in the shared constructor and named BLL and Pack
''' for the base class.
''' </summary>
Public Class Provider
    Inherits ProviderBase

    Private Shared _Instance As Provider
    Private Sub New()
        MyBase.New("BLL", "Pack")
    End Sub
    Shared Sub New()
        _Instance = New Provider
    End Sub

    ''' <summary>
    ''' 视频收藏实例
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Packs() As Packs
        Get
            ' Requests the Packs handler under the key "Packs".
            Return _Instance.GetInstance(Of Packs)("Packs")
        End Get
    End Property

    ''' <summary>
    ''' 创建一个视频收藏对象
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewPack() As IPack
        ' Requests a new Pack under the key "Pack" and returns it as IPack.
        Return _Instance.NewInstance(Of Pack)("Pack")
    End Function
End Class
End Namespace
