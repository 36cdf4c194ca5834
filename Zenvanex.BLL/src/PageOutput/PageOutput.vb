' Records, for each output page, a page name, a page count and an item count in DT_PageOutput.
' PageOutput maps four properties to Data indices 0 to 3, matching Columns = 4. Its ID is declared
' as an integer column rather than a Guid. PageOutputs keeps a lazily created PageOutput as its
' Data and overrides WriteLog with an empty body. Provider is one shared instance that supplies
' the PageOutputs handler and new PageOutput objects.
Imports System.ComponentModel
Imports ZenvaNex.ComponentModel
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.Activator

Namespace PageOutput
''' <summary>
''' 页面输出记录
''' </summary>
''' <remarks></remarks>
Public Class PageOutput
    Inherits DAL.DataBase
    Implements IPageOutput

#Region "私有变量"
    ''' <summary>
    ''' Unlike the Guid IDs elsewhere in this project, this ID is an integer, so it starts at 0
    ''' until it is set or loaded.
    ''' </summary>
    Dim _ID As Integer


    Dim _PageName As String

    Dim _Page As Integer

    Dim _Numbers As Integer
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
    Public Property ID() As Integer Implements IPageOutput.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
            Updated(0)
        End Set
    End Property

    ''' <summary>
    ''' 页面数据个数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Data(1)> _
    <Edit(True, "页面数据个数", True)> _
    Public Property Numbers() As Integer Implements IPageOutput.Numbers
        Get
            Return _Numbers
        End Get
        Set(ByVal value As Integer)
            _Numbers = value
            Updated(1)
        End Set
    End Property

    ''' <summary>
    '''记录页数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Data(2)> _
    <Edit(True, "记录页数", True)> _
    Public Property Page() As Integer Implements IPageOutput.Page
        Get
            Return _Page
        End Get
        Set(ByVal value As Integer)
            _Page = value
            Updated(2)
        End Set
    End Property

    ''' <summary>
    ''' 页面名字
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Data(3)> _
    <Edit(True, "页面名字", True)> _
    Public Property PageName() As String Implements IPageOutput.PageName
        Get
            Return _PageName
        End Get
        Set(ByVal value As String)
            _PageName = value
            Updated(3)
        End Set
    End Property
#End Region

#Region "数据库属性"
    ''' <summary>
    ''' Four matches Data indices 0 to 3 on ID, Numbers, Page and PageName.
    ''' </summary>
    Public Overrides ReadOnly Property Columns() As Integer
        Get
            Return 4
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DT_PageOutput"
        End Get
    End Property
#End Region
End Class
Public Class PageOutputs
    Inherits DAL.InstancesBase

    Private pageout As PageOutput


#Region "属性"
    ''' <summary>
    ''' Creates a blank PageOutput on first read. The setter accepts only a PageOutput and throws
    ''' InvalidCastException for other IData types.
    ''' </summary>
    Public Overrides Property Data() As DAL.IData
        Get
            If Me.pageout Is Nothing Then
                Me.pageout = New PageOutput
            End If
            Return CType(Me.pageout, DAL.IData)
        End Get
        Set(ByVal value As DAL.IData)
            Me.pageout = CType(value, PageOutput)
        End Set
    End Property

    ''' <summary>
    ''' An empty override: the handler writes nothing to the log when WriteLog is called.
    ''' </summary>
    Public Overrides Sub WriteLog(ByVal idate As DAL.IData, ByVal type As DAL.LogType, Optional ByVal where As String = "")

    End Sub
#End Region
End Class


''' <summary>
''' Single shared provider, created in the shared constructor and named BLL and PageOutput for the
''' base class.
''' </summary>
Public Class Provider
    Inherits ProviderBase

    Private Shared _Instance As Provider
    Private Sub New()
        MyBase.New("BLL", "PageOutput")
    End Sub
    Shared Sub New()
        _Instance = New Provider
    End Sub

    Public Shared ReadOnly Property PageOutputs() As PageOutputs
        Get
            Return _Instance.GetInstance(Of PageOutputs)("PageOutputs")
        End Get
    End Property

    ''' <summary>
    ''' Returns the concrete PageOutput type, not an interface, requested under the key
    ''' "PageOutput".
    ''' </summary>
    Public Shared Function NewPageOutput() As PageOutput
        Return _Instance.NewInstance(Of PageOutput)("PageOutput")
    End Function
End Class
End Namespace
