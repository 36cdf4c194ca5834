' Writes timestamped log entries to daily text files in the application folder, and holds the
' worker counter shared by the conversion queue. Each DebugException call reopens the shared
' writer on a file named from its first argument and the date. A lock ensures concurrent
' conversion threads write whole entries one at a time.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class ServiceAL
    Private Shared _IsDebugWritting As Boolean = False
    ''' <summary>
    ''' Opened on Format.TXT when the class initialises; the first DebugException call closes it and
    ''' reuses the field for its own file.
    ''' </summary>
    Private Shared _Debug As StreamWriter = New StreamWriter(My.Application.Info.DirectoryPath & "\Format.TXT", True)
    Private Shared ReadOnly _DebugLock As New Object()
    Private Shared _CurrentThreadCount As Integer = 0
    ''' <summary>
    ''' 调试错误到日志文件
    ''' </summary>
    ''' <param name="inFileName">文件名字</param>
    ''' <param name="inErrorTitle">标题</param>
    ''' <param name="inErrorStr">错误描述</param>
    ''' <param name="isAddEmptyLine">在记录后添加回行</param>
    ''' <remarks></remarks>
    Public Shared Sub DebugException(ByVal inFileName As String, ByVal inErrorTitle As String, ByVal inErrorStr As String, ByVal isAddEmptyLine As Boolean, Optional ByVal inTitleSeparator As String = "=")
        ' One file per name per day, e.g. "Logs" gives Logs_yyyyMMdd.TXT.
        Dim iFilePath As String = _
            My.Application.Info.DirectoryPath & "\" & inFileName & _
            "_" & System.DateTime.Today.ToString("yyyyMMdd") & ".TXT"
        ' Separator runs of 2, 6 and 12 frame the title: with "-" the header reads "-- title
        ' ------ time ------------".
        inErrorTitle = _
            inTitleSeparator.PadRight(2, CChar(inTitleSeparator)) & " " & inErrorTitle & " " & _
            inTitleSeparator.PadRight(6, CChar(inTitleSeparator)) & " " & System.DateTime.Now.ToString() & " " & _
            inTitleSeparator.PadRight(12, CChar(inTitleSeparator))
        Try
            SyncLock _DebugLock
                If _Debug IsNot Nothing Then _Debug.Close()
                _Debug = New StreamWriter(iFilePath, True)
                _Debug.WriteLine(inErrorTitle)
                _Debug.WriteLine(inErrorStr)
                If isAddEmptyLine Then _Debug.WriteLine()
                _Debug.Close()
            End SyncLock
        Catch ex As Exception
            ' Failed writes go to DTCS_ERROR.txt outside the lock, together with the target path
            ' and the exception details.
            Dim DebugW As StreamWriter = New StreamWriter(My.Application.Info.DirectoryPath & "\DTCS_ERROR.txt", True)
            DebugW.WriteLine()
            DebugW.WriteLine(iFilePath)
            DebugW.WriteLine(inErrorTitle)
            DebugW.WriteLine(inErrorStr)
            DebugW.WriteLine(ex.Message)
            DebugW.WriteLine(ex.StackTrace)
            DebugW.WriteLine()
            DebugW.Close()
        Finally
        End Try
    End Sub
End Class
