Imports System.ServiceProcess

''' <summary>
''' 服务管理：启动（或重启）指定计算机上的服务，并返回服务的状态
''' </summary>
Public Class ServiceManager

    ''' <summary>
    ''' 启动服务，服务已在运行时先停止再启动；返回服务名称与当前状态，失败时返回错误信息
    ''' </summary>
    Public Function ServiceStatusFun(ByVal machineName As String, ByVal serviceName As String) As String
        Try
            Using sc As New ServiceController(serviceName, machineName)
                ' Any status other than Stopped, including paused or pending states, leads to a
                ' Stop first, so a running service is restarted instead of left alone.
                If sc.Status <> ServiceControllerStatus.Stopped Then
                    sc.Stop()
                    ' After 30 seconds WaitForStatus throws a timeout exception, and the Catch
                    ' returns its message without attempting Start.
                    sc.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
                End If
                sc.Start()
                sc.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
                Return serviceName & "：" & sc.Status.ToString()
            End Using
        Catch ex As Exception
            ' No exception reaches the caller; failure shows only as an error message after the
            ' service name in place of a status.
            Return serviceName & "：" & ex.Message
        End Try
    End Function

End Class
