Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Imports System.Web

Namespace Log
    ''' <summary>
    ''' Audit entry stored in DT_Logs: the message text, the web user name and the time.
    ''' </summary>
    Public Class Log
        Inherits DataBase
        Implements ILog

#Region "属性"

        ''' <summary>
        ''' Fields are assigned directly, not through the setters, so none is marked Updated.
        ''' CreationDate is local time at construction. Write never sets Guid, so it stays
        ''' Guid.Empty.
        ''' </summary>
        Public Sub New()
            ' Each new Log gets its own key, and Logs.Write builds a new Log for every entry, so
            ' no two written entries share an ID.
            _ID = Guid.NewGuid
            _Message = String.Empty
            ' Logs.Write sets UserName and Message before inserting, so these empty strings only
            ' remain on a Log that is built and stored some other way.
            _UserName = String.Empty
            _CreationDate = DateTime.Now
            _Guid = Guid.Empty
        End Sub

        Private _ID As Guid
        ''' <summary>
        ''' The Data index is the slot that the setter's Updated call marks, and Logs.Write reads
        ''' UpdatedFields at this same index for update entries.
        ''' </summary>
        <Data(0, DataType.Key)> _
        <[Edit](True, "日志ID", True, EditTagType.Text, False)> _
        Public Property ID() As Guid Implements Zenvanex.BLL.Log.ILog.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Guid)
                _ID = value
                ' The index passed here must match the property's Data attribute, or an update
                ' would be logged under the wrong field.
                Updated(0)
            End Set
        End Property

        Private _Message As String
        <Data(1, DataType.Data)> _
        <[Edit](True, "标识", True, EditTagType.Text, False)> _
        Public Property Message() As String Implements Zenvanex.BLL.Log.ILog.Message
            Get
                Return _Message
            End Get
            Set(ByVal value As String)
                _Message = value
                ' Marks slot 1, which matches Data(1) on Message.
                Updated(1)
            End Set
        End Property

        Private _UserName As String
        <Data(2, DataType.Data)> _
        <[Edit](True, "用户名", True, EditTagType.Text, False)> _
        Public Property UserName() As String Implements ILog.UserName
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
                ' Marks slot 2, which matches Data(2) on UserName.
                Updated(2)
            End Set
        End Property

        Private _CreationDate As DateTime
        <Data(3, DataType.Data)> _
        <[Edit](True, "信息", True, EditTagType.Text, False)> _
        Public Property CreationDate() As DateTime Implements ILog.CreationDate
            Get
                Return _CreationDate
            End Get
            Set(ByVal value As DateTime)
                _CreationDate = value
                ' Marks slot 3, which matches Data(3) on CreationDate.
                Updated(3)
            End Set
        End Property

        Private _Guid As Guid
        <Data(4, DataType.Data)> _
        <[Edit](True, "日期", True, EditTagType.Text, False)> _
        Public Property Guid() As Guid Implements ILog.Guid
            Get
                Return _Guid
            End Get
            Set(ByVal value As Guid)
                _Guid = value
                ' Marks slot 4, which matches Data(4) on Guid, the last of the five slots.
                Updated(4)
            End Set
        End Property

        ''' <summary>
        ''' Must equal the number of Data indexes, 0 to 4.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                ' A sixth Data property would take index 5, and this count would then have to be
                ' 6.
                Return 5
            End Get
        End Property

        Public Overrides ReadOnly Property TableName() As String
            Get
                ' Logs.Write inserts every entry into this table through CreateInstance.
                Return "DT_Logs"
            End Get
        End Property
#End Region

    End Class
End Namespace
