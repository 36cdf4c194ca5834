Partial Public Class ServiceAL

    ''' <summary>
    ''' OnStart arms the polling timer only when LoadConfig returns True. On failure it returns
    ''' normally after logging, so the service is still reported as started but never polls.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        '开始转换服务
        If LoadConfig() Then
            DebugException("Logs", "服务启动", "DEBUG 模式：" & IsDebug, True)
            ' The interval is set before Start, so the first tick already uses the configured
            ' TimerInterval.
            TimerAL.Interval = TimerInterval
            TimerAL.Start()
        Else
            DebugException("Logs", "转换服务启动失败", "配置文件加载错误！", True)
        End If

    End Sub

    Protected Overrides Sub OnStop()
        TimerAL.Stop()
    End Sub
    ''' <summary>
    ''' Each timer tick runs one poll of the queue.
    ''' </summary>
    Private Sub TimerAL_Elapsed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAL.Elapsed
        ' Any IsDebug above zero logs a start and end line for each poll; the start line records
        ' MaxThread and _CurrentThreadCount as they were before Execute ran.
        If IsDebug > 0 Then
            DebugException("Debug", "任务轮询 开始", "-- 总线程：" & MaxThread & "　已用线程：" & _CurrentThreadCount, True)
        End If
        Execute()
        If IsDebug > 0 Then DebugException("Debug", "任务轮询 结束", "", False)
    End Sub
End Class
