' Saves, loads and queries media conversion records on top of InstancesBase. Data holds the
' current MediaConvert that base calls such as SelectSingleInstance and UpdateInstance act on. For
' that reason, GetConvertFileByID and Converted assign Data before calling them. Provider builds
' MediaConvert objects and hands out MediaConverts through one shared instance created in its
' shared constructor.
Imports ZenvaNex
Imports ZenvaNex.ComponentModel
Imports ZenvaNex.Activator
Imports Zenvanex.DAL

Namespace Convert

    Public Class MediaConverts
        Inherits InstancesBase

#Region "Override"
        Private _mediaConvert As MediaConvert
        ''' <summary>
        ''' Creates an empty MediaConvert on the first read, so the getter never returns Nothing.
        ''' The setter casts, so assigning another IData type throws InvalidCastException.
        ''' </summary>
        Public Overrides Property Data() As IData
            Get
                If _mediaConvert Is Nothing Then
                    _mediaConvert = New MediaConvert
                End If
                Return _mediaConvert
            End Get
            Set(ByVal Value As IData)
                _mediaConvert = CType(Value, MediaConvert)
            End Set
        End Property
        ''' <summary>
        ''' 记录媒体转换文件处理日志
        ''' </summary>
        ''' <param name="idate"></param>
        ''' <param name="type"></param>
        ''' <param name="where"></param>
        ''' <remarks></remarks>
        Public Overrides Sub WriteLog(ByVal idate As IData, ByVal type As LogType, Optional where As String = "")
            BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub
#End Region

        ''' <summary>
        ''' A record with the empty GUID or no file name returns False before any database call. If
        ''' a row with its ID exists, the result is whether Update touched rows, and no log is
        ''' written. Otherwise Insert runs, and an Add log entry follows only when it reports rows.
        ''' </summary>
        Function CreateInstance(ByVal idate As IData) As Object
            Dim mediaConvert_create As MediaConvert = idate
            If Not mediaConvert_create Is Nothing Then
                If mediaConvert_create.ID.ToString() = "00000000-0000-0000-0000-000000000000" OrElse String.IsNullOrEmpty(mediaConvert_create.FileName) Then
                    Return False
                End If
            End If
            ' As a side effect, this call replaces Data with a record carrying this ID.
            If Not GetConvertFileByID(mediaConvert_create.ID.ToString()) Is Nothing Then
                Return sqlOp.Update(idate) > 0
            End If

            Dim ret As Boolean = sqlOp.Insert(idate) > 0

            If ret Then
                WriteLog(idate, LogType.Add)
            End If

            Return ret
        End Function
        ''' <summary>
        ''' 根据ID获取转换信息
        ''' </summary>
        ''' <param name="id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetConvertFileByID(ByVal id As String) As MediaConvert
            ' Sets a probe holding only the key as Data and lets SelectSingleInstance fill it.
            ' When there is no match, Nothing is returned but Data still holds the probe. A
            ' non-GUID string makes New Guid throw.
            Dim convertData As MediaConvert = Provider.NewMediaConvert
            convertData.ID = New Guid(id)
            Data = convertData
            If SelectSingleInstance() Then
                Return CType(Data, MediaConvert)
            End If
            Return Nothing
        End Function


        ''' <summary>
        ''' Passes conditions on ID, IsConverted 3 and Type 1 to GetCount. Any count above zero
        ''' gives True.
        ''' </summary>
        Public Function HasConvertedByID(ByVal id As String) As Boolean
            Dim list As New ArrayList
            list.Add(New SqlWhereParam("ID", id, SqlWhereType.Equal, LogicType.Or))
            list.Add(New SqlWhereParam("IsConverted", 3, SqlWhereType.Equal, LogicType.And))
            list.Add(New SqlWhereParam("Type", 1, SqlWhereType.Equal, LogicType.And))
            Return GetCount(list) > 0
        End Function

        ''' <summary>
        ''' 判断是否已经转换过
        ''' </summary>
        ''' <param name="fileName"></param>
        ''' <param name="index"></param>
        ''' <returns></returns>
        ''' <remarks>是否有转换文件 True:未转换\ False:已转换</remarks>
        Public Function HasConvertedByFileName(ByVal fileName As String, ByVal index As Integer) As Boolean

            Dim list As New ArrayList
            list.Add(New SqlWhereParam("FileName", fileName, SqlWhereType.Equal, LogicType.Or))
            list.Add(New SqlWhereParam("IsConverted", 3, SqlWhereType.Equal, LogicType.And))
            list.Add(New SqlWhereParam("Type", 3, SqlWhereType.Equal, LogicType.And))
            list.Add(New SqlWhereParam("ConvertIndex", index))

            ' When the ID value comes back empty the method returns True, meaning no finished
            ' conversion at this index. Any ID gives False.
            Dim convertID As String = ScalarFieldValue(list, "ID", "").ToString()

            If ZenvaNex.String.IsNullOrEmpty(convertID) Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' 根据文件名获取最后一次转换的index
        ''' </summary>
        ''' <param name="fileName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetConvertIndexByFileName(ByVal fileName As String) As Integer
            Dim safeFileName As String = fileName
            If safeFileName IsNot Nothing Then
                ' Doubling quotes keeps a name like it's.mp4 inside the SQL literal. A Nothing
                ' name skips this and concatenates as an empty string.
                safeFileName = safeFileName.Replace("'", "''")
            End If
            Dim sql As String = "SELECT Max(ConvertIndex) FROM DT_Media_Convert WHERE filename = '" & safeFileName & "' "
            ' MAX yields a single value. For example, indexes 1, 2 and 3 stored for one file
            ' return 3.
            ' ExecScalar gives "" for a NULL, as MAX answers when the file has no rows yet.
            Dim result As String = sqlOp.ExecScalar(sql, CommandType.Text)
            Dim index As Integer = 0
            If result <> "" Then index = CInt(result)
            Return index
        End Function

        ''' <summary>
        ''' 转换完毕
        ''' </summary>
        ''' <param name="id"></param>
        ''' <remarks></remarks>
        Public Function Converted(ByVal id As String) As Boolean

            Dim convertData As MediaConvert = Provider.NewMediaConvert
            convertData.ID = New Guid(id)

            ' Loads the full row first, so UpdateInstance writes the other values back unchanged.
            ' An unknown ID returns False without writing.
            If sqlOp.SelectSingle(convertData, True) Then
                ' ConvertType.IsConverted (3) marks the conversion as finished.
                convertData.IsConverted = Media.ConvertType.IsConverted
                Me.Data = convertData
                Return Me.UpdateInstance(True)
            Else
                Return False
            End If
        End Function
    End Class


    ''' <summary>
    ''' The private constructor blocks outside creation, and the shared constructor builds the
    ''' single instance before any shared member is first used.
    ''' </summary>
    Public Class Provider
        Inherits ProviderBase
        Private Shared _Instance As Provider

        ''' <summary>
        ''' BLL;Convert Provider
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub New()
            MyBase.New("BLL", "Convert")
        End Sub
        ''' <summary>
        ''' 构造函数
        ''' </summary>
        ''' <remarks></remarks>
        Shared Sub New()
            _Instance = New Provider
        End Sub
        ''' <summary>
        ''' 新建MediaConvert实例
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NewMediaConvert() As IMediaConvert
            Return _Instance.NewInstance(Of MediaConvert)("MediaConvert")
        End Function

        ''' <summary>
        ''' MediaConverts
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property MediaConverts() As MediaConverts
            Get
                Return _Instance.GetInstance(Of MediaConverts)("MediaConverts")
            End Get
        End Property
    End Class
End Namespace
