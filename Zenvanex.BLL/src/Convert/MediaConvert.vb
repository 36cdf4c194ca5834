' Represents one media conversion record for the DT_Media_Convert table as a DataBase object
' exposed through IMediaConvert. Twelve properties each carry a DataAttribute column index from 0
' to 11, with ID at index 3 as the key. Every setter, including ID's, hands its index to Updated,
' and Columns returns 12 to match. MediaConverts reads and sets the integer IsConverted status,
' filters on Type, and reads ConvertIndex back by file name to find the highest index used.
Imports Zenvanex.DAL
Imports ZenvaNex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Namespace Convert


    ''' <summary>
    ''' Column indexes follow the alphabetical order of the property names, which is why the key
    ''' sits at index 3 rather than 0. The attributes, the Updated calls and Columns must stay in
    ''' agreement.
    ''' </summary>
    Public Class MediaConvert
        Inherits DataBase
        Implements IMediaConvert


        ''' <summary>
        ''' A fresh GUID gives every new object a non-empty key, which MediaConverts.CreateInstance
        ''' requires before it will save.
        ''' </summary>
        Private _ID As Guid = System.Guid.NewGuid
        Private _FileName As String
        Private _ServerID As Guid
        Private _CurrentExt As String
        ''' <summary>
        ''' A status code rather than a flag. The HasConverted queries look for 3, which Converted
        ''' writes.
        ''' </summary>
        Private _IsConverted As Integer
        ''' <summary>
        ''' Has no initializer, so it stays at DateTime.MinValue until UploadDate is set.
        ''' </summary>
        Private _UploadDate As Date
        ''' <summary>
        ''' MediaConverts.GetConvertIndexByFileName returns the largest of these values stored for a
        ''' file name, and HasConvertedByFileName matches on it.
        ''' </summary>
        Private _ConvertIndex As Integer
        Private _MediaType As Integer
        Private _ImageTime As Integer
        ''' <summary>
        ''' MediaConverts filters on this value: HasConvertedByID looks for Type 1 and
        ''' HasConvertedByFileName for Type 3.
        ''' </summary>
        Private _Type As Integer

        Private _IsHD As Boolean

        Private _ServerNum As Integer
        ''' <summary>
        ''' Returns 12, one for each index from 0 to 11. UploadDate holds the last index, 11.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 12
            End Get
        End Property
        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_Media_Convert"
            End Get
        End Property

        ''' <summary>
        ''' 转换索引
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(0)> _
        <EditAttribute(True, "转换索引", True, EditTagType.HiddenField)> _
        Public Property ConvertIndex() As Integer Implements IMediaConvert.ConvertIndex
            Get
                Return _ConvertIndex
            End Get
            Set(ByVal Value As Integer)
                ' Each setter assigns the field before calling Updated, so the new value is
                ' already in place when Updated runs.
                _ConvertIndex = Value
                Updated(0)
            End Set
        End Property

        ''' <summary>
        ''' 当前文件后缀
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(1)> _
        <EditAttribute(True, "当前文件后缀", True, EditTagType.HiddenField)> _
        Public Property CurrentExt() As String Implements IMediaConvert.CurrentExt
            Get
                Return _CurrentExt
            End Get
            Set(ByVal Value As String)
                _CurrentExt = Value
                Updated(1)
            End Set
        End Property

        ''' <summary>
        ''' 文件名
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <DataAttribute(2)> _
        <EditAttribute(True, "文件名", True, EditTagType.HiddenField)> _
        Public Property FileName() As String Implements IMediaConvert.FileName
            Get
                Return _FileName
            End Get
            Set(ByVal Value As String)
                _FileName = Value
                Updated(2)
            End Set
        End Property

        ''' <summary>
        ''' 转换记录ID
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <DataAttribute(3, DataType.Key)> _
        <EditAttribute(True, "转换记录ID", True, EditTagType.HiddenField)> _
        Public Property ID() As Guid Implements IMediaConvert.ID
            Get
                Return _ID
            End Get
            Set(ByVal Value As Guid)
                _ID = Value
                ' Unlike Comment.ID, changing this key calls Updated with its column index 3.
                Updated(3)
            End Set
        End Property

        ''' <summary>
        ''' 截图时间
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <DataAttribute(4)> _
        <EditAttribute(True, "截图时间", True, EditTagType.HiddenField)> _
        Public Property ImageTime() As Integer Implements IMediaConvert.ImageTime
            Get
                Return _ImageTime
            End Get
            Set(ByVal Value As Integer)
                _ImageTime = Value
                Updated(4)
            End Set
        End Property

        ''' <summary>
        ''' 转换状态
        ''' 0:等待转换
        ''' 1:排队
        ''' 2:正在转换
        ''' 3:转换完毕
        ''' 4:转换失败
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <DataAttribute(5)> _
        <EditAttribute(True, "转换状态", True, EditTagType.HiddenField)> _
        Public Property IsConverted() As Integer Implements IMediaConvert.IsConverted
            Get
                Return _IsConverted
            End Get
            Set(ByVal Value As Integer)
                _IsConverted = Value
                Updated(5)
            End Set
        End Property
        <DataAttribute(6)> _
        <EditAttribute(True, "是否高清", True, EditTagType.HiddenField)> _
        Public Property IsHD() As Boolean Implements IMediaConvert.IsHD
            Get
                Return _IsHD
            End Get
            Set(ByVal Value As Boolean)
                _IsHD = Value
                Updated(6)
            End Set
        End Property

        ''' <summary>
        ''' 媒体类型(视频or音频)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <DataAttribute(7)> _
        <EditAttribute(True, "文件类型", True, EditTagType.HiddenField)> _
        Public Property MediaType() As Integer Implements IMediaConvert.MediaType
            Get
                Return _MediaType
            End Get
            Set(ByVal Value As Integer)
                _MediaType = Value
                Updated(7)
            End Set
        End Property
        ''' <summary>
        ''' 转换服务器编号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(8)> _
        <EditAttribute(True, "转换服务器编号", True, EditTagType.HiddenField)> _
        Public Property ServerID() As System.Guid Implements IMediaConvert.ServerID
            Get
                Return _ServerID
            End Get
            Set(ByVal Value As System.Guid)
                _ServerID = Value
                Updated(8)
            End Set
        End Property

        ''' <summary>
        ''' 转换服务器所在文件系统index
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(9)> _
        <EditAttribute(True, "当前文件后缀", True, EditTagType.HiddenField)> _
        Public Property ServerNum() As Integer Implements IMediaConvert.ServerNum
            Get
                Return _ServerNum
            End Get
            Set(ByVal Value As Integer)
                _ServerNum = Value
                Updated(9)
            End Set
        End Property


        ''' <summary>
        ''' 类型
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(10)> _
        <EditAttribute(True, "类型", True, EditTagType.HiddenField)> _
        Public Property Type() As Integer Implements IMediaConvert.Type
            Get
                Return _Type
            End Get
            Set(ByVal Value As Integer)
                _Type = Value
                Updated(10)
            End Set
        End Property

        ''' <summary>
        ''' 上传时间
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <DataAttribute(11)> _
        <EditAttribute(True, "上传时间", True, EditTagType.HiddenField)> _
        Public Property UploadDate() As Date Implements IMediaConvert.UploadDate
            Get
                Return _UploadDate
            End Get
            Set(ByVal Value As Date)
                _UploadDate = Value
                Updated(11)
            End Set
        End Property


    End Class

End Namespace
