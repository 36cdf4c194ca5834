' Defines a short-message record, a handler for stored messages and a provider for both. Message
' holds one row of DT_Messages. Each setter stores its value and then calls Updated with the index
' given in that property's Data attribute. Messages keeps one lazily created Message as its Data
' and counts a recipient's messages by filtering on ReceiveUserName. Provider is one shared
' instance, built in its shared constructor, and callers get new Message objects and the Messages
' handler through it. The file also carries the project's resource and settings accessors.
Imports System
Imports System.ComponentModel
Imports ZenvaNex.ComponentModel
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.Activator
Namespace Message
''' <summary>
''' One DT_Messages row. The Data indices 0 to 8 are the column positions, and they are independent
''' of the order in which the properties are declared.
''' </summary>
Public Class Message
    Inherits Zenvanex.DAL.DataBase
    Implements IMessage


#Region "私有变量"
    ''' <summary>
    ''' Each new Message gets its own Guid, so an object that is never loaded from storage still has
    ''' a distinct ID.
    ''' </summary>
    Dim _ID As Guid = System.Guid.NewGuid()
    Dim _ReceiveUserName As String
    Dim _SendUserName As String
    Dim _Title As String
    Dim _Context As String
    ''' <summary>
    ''' Creation time defaults to the moment the object is built, and a message starts unread.
    ''' </summary>
    Dim _CreationDate As DateTime = DateTime.Now
    Dim _State As Integer
    Dim _IsReaded As Boolean = False
    Dim _ParentID As Guid

#End Region


#Region "属性"
    ''' <summary>
    ''' Every setter in this region follows the same pattern: assign the field, then call Updated
    ''' with the number from its Data attribute. A new property needs a new index, and Columns must
    ''' be raised to match.
    ''' </summary>
    <Edit(True, "短信内容", True), Data(1)> _
    Public Property Context() As String Implements IMessage.Context
        Get
            Return _Context
        End Get
        Set(ByVal value As String)
            _Context = value
            Updated(1)
        End Set

    End Property
    <Data(2)> _
    <Edit(True, "发送日期", True)> _
    Public Property CreationDate() As DateTime Implements IMessage.CreationDate
        Get
            Return _CreationDate
        End Get
        Set(ByVal value As DateTime)
            _CreationDate = value
            Updated(2)
        End Set

    End Property
    <Edit(True, "短信ID", True)> _
    <Data(0, DAL.ComponentModel.DataType.Guid)> _
    Public Property ID() As Guid Implements IMessage.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
            Updated(0)
        End Set
    End Property
    <Edit(True, "是否已读", True), Data(3)> _
    Public Property IsReaded() As Boolean Implements IMessage.IsReaded
        Get
            Return _IsReaded
        End Get
        Set(ByVal value As Boolean)
            _IsReaded = value
            Updated(3)
        End Set

    End Property
    <Edit(True, "父短信ID", True), Data(4)> _
    Public Property ParentID() As Guid Implements IMessage.ParentID
        Get
            Return _ParentID
        End Get
        Set(ByVal value As Guid)
            _ParentID = value
            Updated(4)
        End Set
    End Property
    <Edit(True, "收信人", True), Data(5)> _
    Public Property ReceiveUserName() As String Implements IMessage.ReceiveUserName
        Get
            Return _ReceiveUserName
        End Get
        Set(ByVal value As String)
            _ReceiveUserName = value
            Updated(5)
        End Set
    End Property

    <Edit(True, "发信人", True), Data(6)> _
    Public Property SendUserName() As String Implements IMessage.SendUserName
        Get
            Return _SendUserName
        End Get
        Set(ByVal value As String)
            _SendUserName = value
            Updated(6)
        End Set

    End Property
    <Edit(True, "状态", True), Data(7)> _
    Public Property State() As Integer Implements IMessage.State
        Get
            Return _State
        End Get
        Set(ByVal value As Integer)
            _State = value
            Updated(7)
        End Set

    End Property
    <Edit(True, "短信标题", True), Data(8)> _
    Public Property Title() As String Implements IMessage.Title
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
            Updated(8)
        End Set
    End Property
#End Region

#Region "数据库属性"
    ''' <summary>
    ''' Nine matches the Data indices 0 through 8 used by the properties above.
    ''' </summary>
    Public Overrides ReadOnly Property Columns() As Integer
        Get
            Return 9
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DT_Messages"
        End Get
    End Property
#End Region
End Class
''' <summary>
''' Handler for message rows, built on the shared InstancesBase operations.
''' </summary>
Public Class Messages
    Inherits Zenvanex.DAL.InstancesBase


#Region "私有变量"
    Private Message As Message
#End Region

#Region "属性"
    ''' <summary>
    ''' The getter creates a blank Message on first access, so Data is never Nothing when it is
    ''' read. The setter casts to Message, so assigning any other IData implementation throws
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Property Data() As Zenvanex.DAL.IData
        Get
            If Me.Message Is Nothing Then
                Me.Message = New Message
            End If
            Return CType(Me.Message, Zenvanex.DAL.IData)
        End Get
        Set(ByVal value As Zenvanex.DAL.IData)
            Me.Message = CType(value, Message)
        End Set
    End Property

    ''' <summary>
    ''' Sends every log request to the shared Log provider with the same entity, type and condition
    ''' text.
    ''' </summary>
    Public Overrides Sub WriteLog(ByVal idate As DAL.IData, ByVal type As DAL.LogType, Optional ByVal where As String = "")
        BLL.Log.Provider.Logs.Write(idate, type, where)
    End Sub
#End Region

    ''' <summary>
    ''' Returns how many stored messages have the given ReceiveUserName. A user with no messages
    ''' gets 0.
    ''' </summary>
    Public Function GetMessageCountByUserName(ByVal userName As String) As Integer
        Dim dt As New DataTable

        dt = New DataTable
        Dim arr As New ArrayList
        ' A single equality condition. The And logic type has nothing to join here because it is
        ' the only condition.
        Dim para As New DAL.SqlWhereParam("ReceiveUserName", userName, DAL.SqlWhereType.Equal, DAL.LogicType.And)
        arr.Add(para)

        ' The count is taken from the rows returned, so every matching row is fetched just to be
        ' counted.
        dt = Me.SelectsInstance(arr)

        Return dt.Rows.Count
    End Function
End Class


''' <summary>
''' Entry point for this module. The private constructor plus the shared constructor mean exactly
''' one Provider exists, created the first time the class is used.
''' </summary>
Public Class Provider
    Inherits ProviderBase

    Private Shared _Instance As Provider
    Private Sub New()
        ' Identifies this provider by the names BLL and Message for the base class.
        MyBase.New("BLL", "Message")
    End Sub
    Shared Sub New()
        _Instance = New Provider
    End Sub

    ''' <summary>
    ''' 新建一个短消息对象
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewMessage() As IMessage
        ' Requests a Message from the shared instance under the key "Message" and returns it as
        ' IMessage.
        Return _Instance.NewInstance(Of Message)("Message")
    End Function

    ''' <summary>
    ''' 实例化一个短消息处理实例
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Messages() As Messages
        Get

            ' Requests the Messages handler from the shared instance under the key "Messages".
            Return _Instance.GetInstance(Of Messages)("Messages")
        End Get
    End Property
End Class
End Namespace

Namespace My.Resources

''' <summary>
''' Strongly typed resource accessor module.
''' </summary>
<Global.Microsoft.VisualBasic.HideModuleName(), _
Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")> _
Friend Module Resources

    Private resourceMan As Global.System.Resources.ResourceManager

    Private resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' Builds the ResourceManager on first use for the base name Zenvanex.Resources in this
            ' assembly and reuses it after that.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Zenvanex.Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    ''' <summary>
    ''' Culture stays Nothing until it is set. While it is Nothing, ResourceManager lookups use the
    ''' current UI culture.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property
End Module
End Namespace

Namespace My

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"), _
Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    ''' <summary>
    ''' ApplicationSettingsBase.Synchronized wraps the single settings object so it can be shared
    ''' across threads.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property
End Class
End Namespace

Namespace My

<Global.Microsoft.VisualBasic.HideModuleName(), _
Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Module MySettingsProperty

    <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
    Friend ReadOnly Property Settings() As Global.Zenvanex.BLL.My.MySettings
        Get
            ' Shortcut so code can write My.Settings instead of MySettings.Default.
            Return Global.Zenvanex.BLL.My.MySettings.Default
        End Get
    End Property
End Module
End Namespace
