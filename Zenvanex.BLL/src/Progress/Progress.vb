' Holds page-generation progress rows in DT_Progress: the record ID, the current page index and
' the total page count. Progress maps ID to Data index 0, IndexPage to 1 and CountPage to 2,
' matching Columns = 3, even though CountPage is declared before IndexPage. ProgressServ keeps a
' lazily created Progress as its Data and writes no log. Provider is the single shared access
' point for the handler and for new Progress objects.
Imports System.ComponentModel
Imports ZenvaNex.ComponentModel
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.Activator
Namespace Progress
''' <summary>
''' 进度类，为了实现网页的进度条，每生成一个页面都写入一个数据到数据库,这个会导致极大的数据负载，在生成完毕后清楚
''' </summary>
''' <remarks></remarks>

Public Class Progress
    Inherits DAL.DataBase
    Implements IProgress

#Region "私有变量"
    Dim _ID As Integer


    Dim _IndexPage As Integer

    Dim _CountPage As Integer
#End Region

#Region "属性"
    ''' <summary>
    ''' 记录ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>

    <Data(0, DataType.Int)> _
    <Edit(True, "记录ID", True)> _
    Public Property ID() As Integer Implements IProgress.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
            Updated(0)
        End Set
    End Property
    ''' <summary>
    ''' 总页数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Data(2)> _
    <Edit(True, "总页数", True)> _
    Public Property CountPage() As Integer Implements IProgress.CountPage
        Get
            Return _CountPage
        End Get
        Set(ByVal value As Integer)
            _CountPage = value
            Updated(2)
        End Set
    End Property

    ''' <summary>
    ''' 当前生成页数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Data(1)> _
    <Edit(True, "当前生成页数", True)> _
    Public Property IndexPage() As Integer Implements IProgress.IndexPage
        Get
            Return _IndexPage
        End Get
        Set(ByVal value As Integer)
            _IndexPage = value
            Updated(1)
        End Set
    End Property
#End Region

#Region "数据库属性"
    ''' <summary>
    ''' Three matches Data indices 0, 1 and 2.
    ''' </summary>
    Public Overrides ReadOnly Property Columns() As Integer
        Get
            Return 3
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DT_Progress"
        End Get
    End Property
#End Region
End Class
Public Class ProgressServ
    Inherits DAL.InstancesBase
    Private pro As Progress
#Region "属性"
    ''' <summary>
    ''' Creates a blank Progress on first read. Only a Progress can be assigned; other IData types
    ''' throw InvalidCastException.
    ''' </summary>
    Public Overrides Property Data() As DAL.IData

        Get
            If Me.pro Is Nothing Then
                Me.pro = New Progress
            End If
            Return CType(Me.pro, DAL.IData)
        End Get
        Set(ByVal value As DAL.IData)

            Me.pro = CType(value, Progress)

        End Set
    End Property


    ''' <summary>
    ''' An empty override, so progress operations through this handler are not logged.
    ''' </summary>
    Public Overrides Sub WriteLog(ByVal idate As DAL.IData, ByVal type As DAL.LogType, Optional ByVal where As String = "")

    End Sub
#End Region

End Class


''' <summary>
''' Single shared provider, created in the shared constructor and named BLL and Progress for the
''' base class.
''' </summary>
Public Class Provider
    Inherits ProviderBase

    Private Shared _Instance As Provider
    Private Sub New()
        MyBase.New("BLL", "Progress")
    End Sub
    Shared Sub New()
        _Instance = New Provider
    End Sub

    Public Shared ReadOnly Property ProgressServ() As ProgressServ
        Get
            Return _Instance.GetInstance(Of ProgressServ)("ProgressServ")
        End Get
    End Property

    ''' <summary>
    ''' Returns the concrete Progress type, requested under the key "Progress".
    ''' </summary>
    Public Shared Function NewProgress() As Progress
        Return _Instance.NewInstance(Of Progress)("Progress")
    End Function
End Class
End Namespace
