' Polls the DT_MEDIA_CONVERT queue and runs each pending conversion on its own thread, capped by
' MaxThread through the shared _CurrentThreadCount counter. Execute reads rows whose IsConverted
' is 0 and joins each one to its media list record. It packs the result into an HHModel and starts
' ThreadExec, which marks the row 2 while working, then 3 on success or 4 on failure. Every
' increment of the counter in Execute is matched by one decrement: at once when the join finds
' nothing, or in the Finally of ThreadExec. The private helpers open a new SQL connection per call
' and copy reader results into a DataTable.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class ServiceAL
    ''' <summary>
    ''' Each call fills only the free slots: with MaxThread 4 and 3 running, TOP 1 is requested, so
    ''' any further pending rows stay at status 0 for a later call.
    ''' </summary>
    Public Shared Sub Execute()
        '检查队列
        Dim iStr As String = ("SELECT TOP " & (MaxThread - _CurrentThreadCount)) & _
        " C.ID, C.Type, C.IsHD, C.MediaType " & _
        " FROM DT_MEDIA_CONVERT C" & _
        " WHERE C.IsConverted=0"
        ' Stays Nothing when the query throws; the failure is logged and the checks below then
        ' leave the sub.
        Dim iTable As DataTable = Nothing
        Try
            iTable = ExecDataTable(iStr)
        Catch ex As Exception
            DebugException("Logs", "开始转换队列", "数据库执行方法错误，请查看应用程序授权！", True)
        End Try

        ' The queue count log happens only when IsDebug > 0.
        If IsDebug > 0 Then
            ' With debugging on, a Nothing table is reported here and the sub exits; the check
            ' after this block gives the same exit when debugging is off.
            Dim queueCount As Integer = 0
            If iTable IsNot Nothing Then
                queueCount = iTable.Rows.Count
                If queueCount > 0 AndAlso IsDebug > 0 Then DebugException("Debug", "队列初始化", "-- " & queueCount & " 个计划等待执行 已使用线程数 " & _CurrentThreadCount & " / " & MaxThread, True, "-")
            Else
                DebugException("Debug", "数据表返回了 Nothing ！数据库可能运行异常！", "", False)
                Exit Sub
            End If
        End If
        If iTable Is Nothing Then Exit Sub
        Dim Rows As DataRowCollection = iTable.Rows
        For Each Row As DataRow In Rows
            ' Re-checked for each row because threads started earlier in this loop, or threads
            ' finishing meanwhile, change the counter; once the cap is reached the loop stops and
            ' the remaining rows wait.
            If _CurrentThreadCount < MaxThread Then
                ' Incremented before the thread starts, so the next row's check already sees this
                ' slot as taken.
                System.Threading.Interlocked.Increment(_CurrentThreadCount)
                Dim id As String = Row("ID").ToString()
                iStr = "SELECT TOP 1  C.ID, C.ImageTime, C.Type, M.FileExt, M.NAME, M.DETAIL, M.FILENAME"
                ' IsHD picks which media list table the queue row is joined to through its ID2
                ' column.
                If CBool(Row("IsHD")) Then
                    iStr &= " FROM DT_MEDIA_CONVERT C, DT_HDMEDIA_LIST M WHERE C.ID=M.ID2 AND M.ID2=@ID"
                Else
                    iStr &= " FROM DT_MEDIA_CONVERT C, DT_MEDIA_LIST M WHERE C.ID=M.ID2 AND M.ID2=@ID"
                End If
                Dim itb As DataTable = ExecDataTableWithParams(iStr, New SqlParameter("@ID", id))
                ' With no matching media record, the row is marked 4 (failed) and the slot is
                ' released here, because no thread will run to release it.
                If itb.Rows.Count < 1 Then
                    ExecNonQueryWithParams("Update DT_Media_Convert Set IsConverted=4 Where ID=@ID", New SqlParameter("@ID", id))
                    If IsDebug > 0 Then DebugException("Debug", "转换失败", "-- 线程" & _CurrentThreadCount & "  { " & id & " } 没有对应的表关联记录！", True, "-")
                    DebugException("Logs", "文件转换 ID: { " & id & " }", "-- 线程" & _CurrentThreadCount & " 转换失败！没有 DT_MEDIA_CONVERT 与 对应的 MEDIA_LIST 表关联记录！", True)
                    System.Threading.Interlocked.Decrement(_CurrentThreadCount)
                Else
                    ' Name, file and timing come from the joined record, while IsHD and MediaType
                    ' come from the queue row read first.
                    Dim iModel As New HHModel()
                    iModel.ID = itb.Rows(0)("ID").ToString()
                    iModel.FileName = itb.Rows(0)("FileName").ToString
                    iModel.FileExt = itb.Rows(0)("FileExt").ToString
                    iModel.Type = CInt(itb.Rows(0)("Type"))
                    iModel.ImageTime = CInt(itb.Rows(0)("ImageTime"))
                    iModel.Name = itb.Rows(0)("Name").ToString
                    iModel.Detail = itb.Rows(0)("Detail").ToString()
                    iModel.IsHD = CBool(Row("IsHD"))
                    iModel.MediaType = CType(CInt(Row("MediaType")), MediaType)

                    If IsDebug > 0 Then DebugException("Debug", "进入转换线程", "-- 线程" & _CurrentThreadCount & "  [ " & iModel.FileName & " ]  { " & iModel.ID & " } 开始转换", True, "-")

                    ' HHModel is a structure, so passing it as the thread argument boxes a copy
                    ' and the loop can go on reusing its own variable.
                    Dim iT As New System.Threading.Thread(New System.Threading.ParameterizedThreadStart(AddressOf ThreadExec))
                    iT.Start(iModel)
                End If
            Else
                If IsDebug > 0 Then DebugException("Debug", "线程已达上限", "-- 线程已达上限 " & _CurrentThreadCount & " / " & MaxThread & " 〓 { " & Row("ID").ToString() & " } 进入等待", True, "-")
                Exit For
            End If
        Next
    End Sub
    '线程执行
    Public Shared Sub ThreadExec(ByVal inModel As Object)
        ' Snapshot of the running count, used only as a label in log lines; other threads may
        ' change the counter right after.
        Dim iNowThreadCount As Integer = _CurrentThreadCount
        Dim iModel As HHModel = CType(inModel, HHModel)
        Try
        ' Status 2 marks the row as in progress, so it no longer matches the IsConverted=0 queue
        ' query.
        ExecNonQueryWithParams("Update DT_Media_Convert Set IsConverted=2 Where ID=@ID", New SqlParameter("@ID", iModel.ID))

        Dim iInfo As New MediaInfo()
        '文件路径 
        Dim filePath As String = xVideoFilePath & iModel.FileName & iModel.FileExt
        Dim flvPath As String = xFlvPath & iModel.FileName & ".flv"
        Dim imagePath As String = xImageFilePath & iModel.FileName & ".jpg"
        Dim gppPath As String = x3gpPath & iModel.FileName & ".3gp"
        Dim dgvPath As String = xDgvPath & iModel.FileName & ".dgv"
        Dim mp4Path As String = xmp4Path & iModel.FileName & ".mp4"
        Dim dgpPath As String = xDgpPath & iModel.FileName & ".dgp"


        ' FFMPEG is the default; only .rm, .rmvb and .mov sources switch to Mencoder.
        Dim iProvider As ConvertProviderType = ConvertProviderType.FFMPEG

        Select Case iModel.FileExt.ToLower()
            Case ".flv"
                ' An FLV source is copied to the FLV path unchanged, and the OrElse test further
                ' down then skips re-encoding it.
                If File.Exists(filePath) Then File.Copy(filePath, flvPath, True)
            Case ".rm"
                iProvider = ConvertProviderType.Mencoder
            Case ".rmvb"
                iProvider = ConvertProviderType.Mencoder
            Case ".mov"
                iProvider = ConvertProviderType.Mencoder
            Case Else

        End Select


        ' Type from the queue table is cast directly; only HD and NormalImage are tested, and
        ' every other value takes the full conversion path with the normal FLV profile.
        Dim iConvertAction As ConvertAction = CType(iModel.Type, ConvertAction)

        ' The profile chosen here sizes both the FLV and the screenshot; the variable is
        ' reassigned to a 3GP profile later.
        Dim iInfoFLV_or_HD As New MediaInfo()
        Select Case iConvertAction
            Case ConvertAction.HD
                iInfoFLV_or_HD = xFlvMediaInfo_HD
            Case Else
                iInfoFLV_or_HD = xFlvMediaInfo
        End Select
        Dim DGVHttpName As String = iModel.Name
        Dim DGVHttpPath As String = xDgvURL & iModel.FileName & ".dgv"
        Dim DGVHttpDetail As String = iModel.Detail
        ' Collects every error message and doubles as the result flag: any text in it marks the
        ' whole job as failed at the end.
        Dim DGVHttpInfo As String = ""

        Dim iErrorInfo As String = "源文件路径：" & filePath & vbCrLf & "FLV文件路径：" & flvPath
        DebugException("Logs", "文件转换 ID: { " & iModel.ID & " } ====== 使用线程ID：" & iNowThreadCount, iErrorInfo, True)


        '文件检查
        If Not File.Exists(filePath) Then
            DGVHttpInfo &= "找不到上传的视频文件！"
        Else
            '获取媒体信息
            iInfo = MediaConvert.GetMediaInfo(filePath)
            ' A Nothing result is replaced so the later read of iInfo.Length on the success path
            ' has an object.
            If iInfo Is Nothing Then iInfo = New MediaInfo()

            '开始生成
            Dim imageSize As String = "0x0"
            If xImageWidth = 0 AndAlso xImageHeight = 0 Then
                imageSize = iInfoFLV_or_HD.WidthAndHeight
            ElseIf xImageWidth = 0 AndAlso xImageHeight <> 0 Then
                imageSize = CInt((iInfoFLV_or_HD.Width * xImageHeight) / iInfoFLV_or_HD.Height) & "x" & xImageHeight
            ElseIf xImageWidth <> 0 AndAlso xImageHeight = 0 Then
                imageSize = xImageWidth & "x" & CInt((iInfoFLV_or_HD.Height * xImageWidth) / iInfoFLV_or_HD.Width)
            Else
                imageSize = xImageWidth & "x" & xImageHeight
            End If

            Try
                Select Case iConvertAction
                    ' Screenshot-only jobs read the image from flvPath, so they depend on an FLV
                    ' already being at that path, for example one copied above from an .flv
                    ' source.
                    Case ConvertAction.NormalImage
                        If iModel.MediaType = MediaType.Audio Then
                            DGVHttpInfo &= vbCrLf & "音频文件不能截图！"
                        Else
                            If Not MediaConvert.ConvertToImage(flvPath, imagePath, iModel.ImageTime, imageSize) Then DGVHttpInfo &= vbCrLf & "截图失败：" & MediaConvert.ErrorStr
                        End If
                    ' Every later output reads the FLV, so the other formats are made only when
                    ' the source already was FLV or the encode succeeded; audio sources are
                    ' flagged to the encoder.
                    Case Else
                        '生成 FLV
                        If iModel.FileExt.ToLower = ".flv" OrElse MediaConvert.ConvertToFLV(filePath, flvPath, iProvider, iInfoFLV_or_HD, iModel.MediaType = MediaType.Audio) Then
                            '生成截图
                            If iModel.MediaType <> MediaType.Audio Then
                                ' Audio files get no screenshot but still pass on to the 3GP, DGV
                                ' and MP4 steps below.
                                If Not MediaConvert.ConvertToImage(flvPath, imagePath, iModel.ImageTime, imageSize) Then DGVHttpInfo &= vbCrLf & "截图失败：" & MediaConvert.ErrorStr
                            End If

                            '生成 3gp 
                            Select Case iConvertAction 'qcif (宽:176; 高:144) 
                                ' The HD or normal choice supplies the remaining 3GP settings,
                                ' because width and height are overwritten below for each size.
                                Case ConvertAction.HD
                                    iInfoFLV_or_HD = x3GPMediaInfo_HD '宽:352; 高:288 
                                Case Else
                                    iInfoFLV_or_HD = x3GPMediaInfo '宽:176; 高:144 
                            End Select
                            If xIsTo3GP Then
                                '生成 3gp 
                                iInfoFLV_or_HD.Width = 176 '宽:176; 
                                iInfoFLV_or_HD.Height = 144 '高:144 
                                ' Three files come from one profile by changing its size: 176x144
                                ' to name.3gp, 128x96 to name_2.3gp and 352x288 to name_3.3gp; the
                                ' suffix replaces the last four characters, ".3gp".
                                If Not MediaConvert.ConvertTo3GP(flvPath, gppPath, iInfoFLV_or_HD) Then DGVHttpInfo &= vbCrLf & "生成 3GP (176x144) 失败：" & MediaConvert.ErrorStr

                                '生成2. 3gp
                                iInfoFLV_or_HD.Width = 128 '宽:128; 
                                iInfoFLV_or_HD.Height = 96 '高 96
                                If Not MediaConvert.ConvertTo3GP(flvPath, gppPath.Substring(0, gppPath.Length - 4) & "_2.3gp", iInfoFLV_or_HD) Then DGVHttpInfo &= vbCrLf & "生成 3GP (128x96)  失败：" & MediaConvert.ErrorStr

                                '生成3. 3gp
                                iInfoFLV_or_HD.Width = 352 '宽:352; 
                                iInfoFLV_or_HD.Height = 288 '高288 
                                If Not MediaConvert.ConvertTo3GP(flvPath, gppPath.Substring(0, gppPath.Length - 4) & "_3.3gp", iInfoFLV_or_HD) Then DGVHttpInfo &= vbCrLf & "生成 3GP (352x288)  失败：" & MediaConvert.ErrorStr

                            End If


                            '生成 DGV(在线播放文件) 
                            If xIsToDGV Then
                                If Not MediaConvert.ConvertToDGV(flvPath, dgvPath) Then DGVHttpInfo &= vbCrLf & "生成 DGV 失败：" & MediaConvert.ErrorStr
                            End If

                            If xIsToMP4 Then
                                ' Nothing is passed as the MP4 settings, unlike the other formats,
                                ' which receive a profile.
                                If Not MediaConvert.ConvertToMP4(flvPath, mp4Path, Nothing) Then DGVHttpInfo &= vbCrLf & "生成 MP4 失败：" & MediaConvert.ErrorStr
                            End If
                            '生成DGP文件
                            If xIsToDGV Then
                                ' The DGP file points at the DGV web address built from xDgvURL,
                                ' so it is written under the same xIsToDGV switch; its result is
                                ' not checked and never adds to the error text.
                                DT_ConvertServer.VFun.Dgp.ToDGP(DGVHttpName, DGVHttpPath, DGVHttpDetail, dgpPath)
                            End If
                        Else
                            DGVHttpInfo &= vbCrLf & "生成 FLV 失败：" & MediaConvert.ErrorStr
                        End If
                End Select
            Catch ex As Exception
                ' Exceptions from any converter are folded into the error text, so the row is
                ' still marked failed below instead of staying at status 2.
                DGVHttpInfo &= vbCrLf & "捕获错误：" & ex.StackTrace
            End Try
        End If

        ' Any message, even one failed 3GP size, marks the row 4; there is no partial-success
        ' status.
        If DGVHttpInfo <> "" Then
            ExecNonQueryWithParams("Update DT_Media_Convert Set IsConverted=4 Where ID=@ID", New SqlParameter("@ID", iModel.ID))
            DebugException("ERR", "文件转换错误 ID: { " & iModel.ID & " }", DGVHttpInfo, True)
            ' The count minus one leaves out this thread, whose slot is released only in the
            ' Finally below.
            If IsDebug > 0 Then DebugException("Debug", "线程" & iNowThreadCount & " 转换失败", "-- 线程" & iNowThreadCount & "  [ " & iModel.FileName & " ]  { " & iModel.ID & " } 尚有 " & _CurrentThreadCount - 1 & " 个线程转换中", True, "-")
        Else
            ' Status 3 closes the queue row, and the matching media list row is flagged converted
            ' too.
            ExecNonQueryWithParams("Update DT_Media_Convert Set IsConverted=3 Where ID=@ID", New SqlParameter("@ID", iModel.ID))
            If iModel.IsHD Then
                ' FileSize receives the media length as a date-time string counted in seconds from
                ' 2000-01-01: a length of 125 becomes 2000-01-01 00:02:05, formatted in the
                ' current culture.
                ExecNonQueryWithParams("Update DT_HDMedia_List Set IsConverted=1, FileSize=@FileSize Where ID2=@ID", New SqlParameter("@FileSize", CDate("2000-1-1").AddSeconds(iInfo.Length).ToString()), New SqlParameter("@ID", iModel.ID))
            Else
                ExecNonQueryWithParams("Update DT_Media_List Set IsConverted=1, FileSize=@FileSize Where ID2=@ID", New SqlParameter("@FileSize", CDate("2000-1-1").AddSeconds(iInfo.Length).ToString()), New SqlParameter("@ID", iModel.ID))
            End If


            ' The uploaded source is removed only after a conversion with no errors.
            If IsDeleteVideoFile Then File.Delete(filePath)
            If IsDebug > 0 Then DebugException("Debug", "线程" & iNowThreadCount & " 转换完成", "-- 线程" & iNowThreadCount & "  [ " & iModel.FileName & " ]  { " & iModel.ID & " } 尚有 " & _CurrentThreadCount - 1 & " 个线程转换中", True, "-")
        End If

        Catch ex As Exception
            ' Reached for failures outside the inner Try, such as database errors; the status
            ' update is wrapped again so a second database failure is swallowed instead of
            ' escaping the thread.
            DebugException("ERR", "文件转换错误 ID: { " & iModel.ID & " }", "捕获错误：" & ex.StackTrace, True)
            Try
                ExecNonQueryWithParams("Update DT_Media_Convert Set IsConverted=4 Where ID=@ID", New SqlParameter("@ID", iModel.ID))
            Catch
            End Try
        Finally
            ' Releases the slot taken in Execute on every exit path: success, failure or
            ' exception.
            System.Threading.Interlocked.Decrement(_CurrentThreadCount)
        End Try
    End Sub

    '更新非查询
    '返回：受影响记录数
    Protected Shared Function ExecNonQuery(ByVal inSqlStr As String) As Integer
        ' ExecuteNonQuery either replaces -1 with the affected row count or throws, so callers get
        ' a count or an exception.
        Dim iReturnValue As Integer = -1
        Using iConnection As New SqlClient.SqlConnection(ConnStr)
            Using iCommand As New SqlClient.SqlCommand(inSqlStr, iConnection)
                iConnection.Open()
                iReturnValue = iCommand.ExecuteNonQuery()
                iConnection.Close()
            End Using
        End Using
        Return iReturnValue
    End Function

    '执行SQL 返回DataTable(可多表)
    Protected Shared Function ExecDataTable(ByVal inSqlStr As String, Optional ByVal inTableNum As Integer = 0) As DataTable
        ' inTableNum selects which result set of a multi-statement batch is returned: 1 skips the
        ' first and returns the second.
        Dim iReturnValue As DataTable
        Using iConnection As New SqlClient.SqlConnection(ConnStr)
            Using iCommand As New SqlClient.SqlCommand(inSqlStr, iConnection)
                iConnection.Open()
                ' The reader is fully consumed and closed inside CDataTable before the connection
                ' closes, so the returned table holds no link to the database.
                Dim rd As IDataReader = iCommand.ExecuteReader()
                iReturnValue = CDataTable(rd, inTableNum)
                iConnection.Close()
            End Using
        End Using
        Return iReturnValue
    End Function

    '带参数更新非查询
    '返回：受影响记录数
    Private Shared Function ExecNonQueryWithParams(ByVal inSqlStr As String, ByVal ParamArray inParams() As SqlParameter) As Integer
        Dim iReturnValue As Integer = -1
        Using iConnection As New SqlClient.SqlConnection(ConnStr)
            Using iCommand As New SqlClient.SqlCommand(inSqlStr, iConnection)
                ' Parameters are bound by name, so values such as IDs are sent apart from the SQL
                ' text.
                iCommand.Parameters.AddRange(inParams)
                iConnection.Open()
                iReturnValue = iCommand.ExecuteNonQuery()
                iConnection.Close()
            End Using
        End Using
        Return iReturnValue
    End Function

    '带参数执行SQL 返回DataTable
    Private Shared Function ExecDataTableWithParams(ByVal inSqlStr As String, ByVal ParamArray inParams() As SqlParameter) As DataTable
        Dim iReturnValue As DataTable
        Using iConnection As New SqlClient.SqlConnection(ConnStr)
            Using iCommand As New SqlClient.SqlCommand(inSqlStr, iConnection)
                ' Works like ExecNonQueryWithParams but returns the first result set as a table.
                iCommand.Parameters.AddRange(inParams)
                iConnection.Open()
                Dim rd As IDataReader = iCommand.ExecuteReader()
                iReturnValue = CDataTable(rd, 0)
                iConnection.Close()
            End Using
        End Using
        Return iReturnValue
    End Function

    '返回：       DataTable
    Private Shared Function CDataTable(ByRef oDataReader As IDataReader, Optional ByVal inTableNum As Integer = 0) As DataTable
        Dim iColumn_ As Integer
        Dim iRow As DataRow
        Dim iDataTable As New DataTable
        Dim iSchemaTable As New DataTable
        Dim j As Integer
        ' NextResult is called inTableNum times to skip earlier result sets; e.g. 2 moves past the
        ' first two and reads the third.
        If inTableNum <> 0 Then
            For j = 1 To inTableNum
                oDataReader.NextResult()
            Next
        End If
        ' Columns are built from the schema's ColumnName and DataType, so a result with two
        ' columns of the same name makes Columns.Add throw.
        iSchemaTable = oDataReader.GetSchemaTable
        For iColumn_ = 0 To iSchemaTable.Rows.Count - 1
            iDataTable.Columns.Add( _
                CStr(iSchemaTable.Rows(iColumn_)("ColumnName")), _
                CType(iSchemaTable.Rows(iColumn_)("DataType"), System.Type))
        Next iColumn_
        ' Values are copied by column name; an empty result still returns a table with all its
        ' columns and no rows.
        Do While oDataReader.Read
            iRow = iDataTable.NewRow
            For iColumn_ = 0 To iSchemaTable.Rows.Count - 1
                iRow(iColumn_) = oDataReader(CStr(iSchemaTable.Rows(iColumn_)("ColumnName")))
            Next iColumn_
            iDataTable.Rows.Add(iRow)
        Loop
        ' Closing the reader here ends its use before the callers close the connection.
        oDataReader.Close()
        iSchemaTable.Rows.Clear()
        iSchemaTable.Dispose()
        Return iDataTable
    End Function

End Class
