' Drives external command-line tools to transcode media. MPlayer probes a file, Mencoder or FFmpeg
' re-encodes it to FLV, FFmpeg turns an FLV into MP4, 3GP or a set of JPEG stills, and a separate
' tool makes DGV. Each conversion builds a Process with no shell and no window, falls back to a
' default wherever a MediaInfo value is zero, and logs the command line when debugging is on. It
' then blocks until the tool exits. MediaInfo carries the probed or requested width, height,
' length, frame rate and bitrates, and clamps negatives to zero, so zero reads as "use the
' default". Failures return False and leave a message in the shared ErrorStr.
Imports System.IO

Public Class MediaConvert
    ''' <summary>
    ''' Shared by every method and every caller, and written only on failure. After a True result it
    ''' can still hold an older message, so read it right after a False return.
    ''' </summary>
    Public Shared ErrorStr As String = ""

    ''' <summary>
    ''' 转换成 Flv
    ''' </summary>
    ''' <param name="inVideoFilePath">输入文件路径</param>
    ''' <param name="inFlvFilePath">输出文件路径</param>
    Public Shared Function ConvertToFLV(ByVal inVideoFilePath As String, ByVal inFlvFilePath As String, Optional ByVal inCPType As ConvertProviderType = ConvertProviderType.Mencoder, Optional ByVal inMediaInfo As MediaInfo = Nothing, Optional ByVal isAudio As Boolean = False) As Boolean
        ' NONE is rejected before any process is built. Mencoder takes the first branch, and every
        ' other value goes to FFmpeg. True only means the tool started and exited without an
        ' exception; the exit code and the output file are not inspected.
        If inCPType = ConvertProviderType.NONE Then
            ErrorStr = "转换类型为 NONE"
            Return False
        End If
        Dim cMediaInfo As MediaInfo
        ' The source is probed before encoding. Its width and height are read only in the FFmpeg
        ' sizing step, to keep the source aspect ratio. This call sits outside any Try, so a probe
        ' failure throws out of this method instead of returning False.
        cMediaInfo = GetMediaInfo(inVideoFilePath)

        Dim tCmd As New Process

        ' UseShellExecute has to be False for CreateNoWindow to take effect on the child process.
        tCmd.StartInfo.UseShellExecute = False
        tCmd.StartInfo.CreateNoWindow = True
        tCmd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden


        If inCPType = ConvertProviderType.Mencoder Then
            tCmd.StartInfo.FileName = xConvertProviderPath & "Mencoder.exe"

            ''按照正常模式处理。
            If inMediaInfo Is Nothing Then
                If isAudio Then
                    tCmd.StartInfo.Arguments = " -quiet  """ & inVideoFilePath & """  -o """ & inFlvFilePath & """  -oac mp3lame -lameopts abr:br=56 -srate 22050 -af channels=2  -ovc lavc  -vf harddup,hqdn3d,scale=176:-3  -lavcopts vcodec=flv:vbitrate=152:mbd=2:trell:v4mv:turbo:keyint=45 -ofps 15 -of lavf"
                Else
                    tCmd.StartInfo.Arguments = " -quiet  """ & inVideoFilePath & """  -o """ & inFlvFilePath & """  -oac mp3lame -lameopts abr:br=56 -srate 22050 -af channels=2  -ovc lavc  -vf harddup,hqdn3d,scale=176:-3  -lavcopts vcodec=flv:vbitrate=152:mbd=2:trell:v4mv:turbo:keyint=45 -ofps 15 -of lavf"
                End If
            Else
                ' Each MediaInfo value is appended only when positive. Zero falls back to the
                ' literal in the Else branch, so a caller can override some settings and leave the
                ' rest at their defaults.
                tCmd.StartInfo.Arguments = " -quiet  """ & inVideoFilePath & """  -o """ & inFlvFilePath & """"

                '音频设置，高 128 CD 128  低 56
                If inMediaInfo.AB > 0 Then
                    tCmd.StartInfo.Arguments &= "  -oac mp3lame -lameopts abr:br=" & inMediaInfo.AB
                Else
                    tCmd.StartInfo.Arguments &= "  -oac mp3lame -lameopts abr:br=56"
                End If

                '采样率，高 44100  低 22050
                If inMediaInfo.AR > 0 Then
                    tCmd.StartInfo.Arguments &= "  -srate " & inMediaInfo.AR & " -af channels=2"
                Else
                    tCmd.StartInfo.Arguments &= "  -srate 22050 -af channels=2"
                End If

                '宽度设置
                If inMediaInfo.Width > 0 AndAlso inMediaInfo.Height > 0 Then
                    ' Only the width reaches Mencoder's scale filter. The height part is always
                    ' -3; inMediaInfo.Height is checked only to pick this branch.
                    tCmd.StartInfo.Arguments &= "  -ovc lavc  -vf harddup,hqdn3d,scale=" & inMediaInfo.Width & ":-3"
                Else
                    tCmd.StartInfo.Arguments &= "  -ovc lavc  -vf harddup,hqdn3d,scale=320:-3"
                End If

                '码率设置，高 720 CD 960  FLV清晰效果 640*480*2  10*640*480*2  连贯效果 400  低 152
                If inMediaInfo.BIT > 0 Then
                    tCmd.StartInfo.Arguments &= "  -lavcopts vcodec=flv:vbitrate=" & inMediaInfo.BIT & ":mbd=2:trell:v4mv:turbo:keyint=45"
                Else
                    tCmd.StartInfo.Arguments &= "  -lavcopts vcodec=flv:vbitrate=152:mbd=2:trell:v4mv:turbo:keyint=45"
                End If

                '每秒帧数设置,高 25 CD 30 低 15
                If inMediaInfo.FPS > 0 Then
                    tCmd.StartInfo.Arguments &= " -ofps " & inMediaInfo.FPS & " -of lavf"
                Else
                    tCmd.StartInfo.Arguments &= " -ofps 15 -of lavf"
                End If

            End If
            ' The loop polls HasExited with no sleep, so the calling thread stays occupied until
            ' the encoder finishes.
            Try
                If ModuleAL.IsDebug = 1 Then
                    ServiceAL.DebugException("Cmd", "脚本", tCmd.StartInfo.FileName & tCmd.StartInfo.Arguments, True, "=")
                End If
                tCmd.Start()
                Do Until tCmd.HasExited
                Loop
            Catch ex As Exception
                ' This covers a failed Start or any other exception. The message is recorded, a
                ' child that is still running is killed, and Finally disposes the Process on every
                ' path.
                ErrorStr = ex.Message
                KillRunning(tCmd)
                Return False
            Finally
                tCmd.Dispose()
            End Try
        Else
            tCmd.StartInfo.FileName = xConvertProviderPath & "FFMPEG.exe"
            If inMediaInfo Is Nothing Then
                If isAudio Then
                    tCmd.StartInfo.Arguments = "-y -i """ & inVideoFilePath & """ -ab 56k -ar 22050 """ & inFlvFilePath & """"
                Else
                    tCmd.StartInfo.Arguments = "-y -i """ & inVideoFilePath & """ -ab 56k -ar 22050 -b 500k -r 15 """ & inFlvFilePath & """"
                End If
            Else
                ' The FFmpeg branch follows the same rule as Mencoder: positive MediaInfo values
                ' override, and zero takes the default. The -y flag lets FFmpeg overwrite an
                ' existing output file without prompting.
                tCmd.StartInfo.Arguments = "-y -i """ & inVideoFilePath & """"

                '音频设置，高 128 CD 128  低 56
                If inMediaInfo.AB > 0 Then
                    tCmd.StartInfo.Arguments &= " -ab " & inMediaInfo.AB & "k"
                Else
                    tCmd.StartInfo.Arguments &= " -ab 56k"
                End If

                '采样率，高 44100  低 22050
                If inMediaInfo.AR > 0 Then
                    tCmd.StartInfo.Arguments &= " -ar " & inMediaInfo.AR
                Else
                    tCmd.StartInfo.Arguments &= " -ar 22050"
                End If

                ' Audio-only conversions skip video bitrate, frame rate and size, so only -ab and
                ' -ar are passed.
                If Not isAudio Then
                    '码率设置，高 720 CD 960  FLV清晰效果 640*480*2  10*640*480*2  连贯效果 400  低 152
                    If inMediaInfo.BIT > 0 Then
                        tCmd.StartInfo.Arguments &= " -b " & inMediaInfo.BIT & "k"
                    Else
                        tCmd.StartInfo.Arguments &= " -b 5000k"
                    End If

                    '帧数设置，高 25 CD 30 低 15
                    If inMediaInfo.FPS > 0 Then
                        tCmd.StartInfo.Arguments &= " -r " & inMediaInfo.FPS
                    Else
                        tCmd.StartInfo.Arguments &= " -r 15"
                    End If

                    '尺寸
                    If inMediaInfo.Width > 0 AndAlso inMediaInfo.Height > 0 Then
                        If cMediaInfo.Width > 0 AndAlso cMediaInfo.Height > 0 Then
                            ' The height is scaled to keep the source aspect ratio, then bumped to
                            ' an even number. Example: a requested width of 350 on a 720x480
                            ' source gives 350*480/720 = 233.33, rounded to 233, then raised to
                            ' 234. Math.Round rounds halves to even, so 232.5 becomes 232.
                            Dim tNewHeight As Integer = CInt(Math.Round(inMediaInfo.Width * cMediaInfo.Height / cMediaInfo.Width))
                            If tNewHeight Mod 2 = 1 Then
                                tNewHeight += 1
                            End If
                            tCmd.StartInfo.Arguments &= " -s " & inMediaInfo.Width & "x" & tNewHeight
                        Else
                            tCmd.StartInfo.Arguments &= " -s " & inMediaInfo.Width & "x" & inMediaInfo.Height
                        End If
                    End If
                End If

                ' FFmpeg takes the last bare path as the output, so it must be appended after
                ' every option.
                tCmd.StartInfo.Arguments &= " """ & inFlvFilePath & """"
            End If
            Try
                If ModuleAL.IsDebug = 1 Then
                    ServiceAL.DebugException("Cmd", "脚本", tCmd.StartInfo.FileName & tCmd.StartInfo.Arguments, True, "=")
                End If
                tCmd.Start()
                Do Until tCmd.HasExited
                Loop
            Catch ex As Exception
                ErrorStr = ex.Message
                KillRunning(tCmd)
                Return False
            Finally
                tCmd.Dispose()
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' 转换成 MP4
    ''' </summary>
    ''' <param name="inFlvFilePath">输入文件路径</param>
    ''' <param name="inmp4FilePath">输出文件路径</param>
    Public Shared Function ConvertToMP4(ByVal inFlvFilePath As String, ByVal inmp4FilePath As String, Optional ByVal inMediaInfo As MediaInfo = Nothing) As Boolean
        ' An input that is missing or empty is refused before FFmpeg is launched, so a bad input
        ' never reaches the tool.
        If Not File.Exists(inFlvFilePath) Then
            ErrorStr = "找不到 FLV 源文件"
            Return False
        End If
        Dim finfo As New FileInfo(inFlvFilePath)
        If finfo.Length = 0 Then
            ErrorStr = " FLV 源文件大小为0"
            Return False
        End If

        Dim tCmd As New Process

        tCmd.StartInfo.UseShellExecute = False
        tCmd.StartInfo.CreateNoWindow = True
        tCmd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden


        tCmd.StartInfo.FileName = xConvertProviderPath & "FFMPEG.exe"

        ''按照正常模式处理。
        If inMediaInfo Is Nothing Then
            inMediaInfo = New MediaInfo()
        End If

        ' The argument string is fixed: 128k audio at 48000 Hz, a 29.97 frame rate and a 400*240
        ' size, whatever the source.
        tCmd.StartInfo.Arguments = "-y -i """ & inFlvFilePath & """ -ab 128k"
        tCmd.StartInfo.Arguments &= " -ar 48000"
        tCmd.StartInfo.Arguments &= " -b 150000"
        tCmd.StartInfo.Arguments &= " -r 29.97"
        tCmd.StartInfo.Arguments &= " -s 400*240"
        tCmd.StartInfo.Arguments &= " """ & inmp4FilePath & """"

        Try
            If ModuleAL.IsDebug = 1 Then
                ServiceAL.DebugException("Cmd", "脚本", tCmd.StartInfo.FileName & tCmd.StartInfo.Arguments, True, "=")
            End If
            tCmd.Start()
            Do Until tCmd.HasExited
            Loop
        Catch ex As Exception
            ErrorStr = ex.Message
            KillRunning(tCmd)
            Return False
        Finally
            tCmd.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Converts an FLV to 3GP with FFmpeg, using mono audio at a fixed 12200 bitrate and 8000 Hz
    ''' sample rate. Video bitrate and frame rate come from MediaInfo when positive, otherwise
    ''' 128000 and 10.
    ''' </summary>
    Public Shared Function ConvertTo3GP(ByVal inFlvFilePath As String, ByVal in3gpFilePath As String, Optional ByVal inMediaInfo As MediaInfo = Nothing) As Boolean
        If Not File.Exists(inFlvFilePath) Then
            ErrorStr = "找不到 FLV 源文件"
            Return False
        End If
        Dim finfo As New FileInfo(inFlvFilePath)
        If finfo.Length = 0 Then
            ErrorStr = " FLV 源文件大小为0"
            Return False
        End If

        Dim tCmd As New Process

        tCmd.StartInfo.UseShellExecute = False
        tCmd.StartInfo.CreateNoWindow = True
        tCmd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden


        tCmd.StartInfo.FileName = xConvertProviderPath & "FFMPEG.exe"

        ''按照正常模式处理。
        If inMediaInfo Is Nothing Then
            inMediaInfo = New MediaInfo()
        End If

        tCmd.StartInfo.Arguments = "-y -i """ & inFlvFilePath & """ -ac 1"
        If inMediaInfo.BIT > 0 Then
            tCmd.StartInfo.Arguments &= " -b " & inMediaInfo.BIT
        Else
            tCmd.StartInfo.Arguments &= " -b 128000"
        End If
        If inMediaInfo.FPS > 0 Then
            tCmd.StartInfo.Arguments &= " -r " & inMediaInfo.FPS
        Else
            tCmd.StartInfo.Arguments &= " -r 10"
        End If
        tCmd.StartInfo.Arguments &= " -ab 12200"
        tCmd.StartInfo.Arguments &= " -ar 8000"

        ' This test is the same as the one inside WidthAndHeight, so that property's 320x240
        ' fallback is never reached here. A missing size becomes 176x144 instead.
        If inMediaInfo.Width > 0 AndAlso inMediaInfo.Height > 0 Then
            tCmd.StartInfo.Arguments &= " -s " & inMediaInfo.WidthAndHeight
        Else
            tCmd.StartInfo.Arguments &= " -s 176x144"
        End If
        tCmd.StartInfo.Arguments &= " """ & in3gpFilePath & """"

        Try
            If ModuleAL.IsDebug = 1 Then
                ServiceAL.DebugException("Cmd", "脚本", tCmd.StartInfo.FileName & tCmd.StartInfo.Arguments, True, "=")
            End If
            tCmd.Start()
            Do Until tCmd.HasExited
            Loop
        Catch ex As Exception
            ErrorStr = ex.Message
            KillRunning(tCmd)
            Return False
        Finally
            tCmd.Dispose()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' 转换成DGV格式
    ''' </summary>
    ''' <remarks>无论如何，转换速度不理想</remarks>
    Public Shared Function ConvertToDGV(ByVal inFlvFilePath As String, ByVal inDgvFilePath As String) As Boolean
        If Not File.Exists(inFlvFilePath) Then
            ErrorStr = "找不到 FLV 源文件"
            Return False
        End If
        Dim finfo As New FileInfo(inFlvFilePath)
        If finfo.Length = 0 Then
            ErrorStr = " FLV 源文件大小为0"
            Return False
        End If

        Dim tCmd As New Process

        tCmd.StartInfo.UseShellExecute = False
        tCmd.StartInfo.CreateNoWindow = True
        tCmd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden


        ' Runs a separate tool from xDgvConvertProviderPath and passes it the provider path, a TMP
        ' subfolder under it, fixed numeric settings, then the input and output paths.
        tCmd.StartInfo.FileName = xDgvConvertProviderPath & "savMakeCommanline.exe"
        ' Every backslash is doubled, and then any run of four is cut back to two. "D:\v\a.flv"
        ' becomes "D:\\v\\a.flv". A path that already held a double backslash, such as "\\srv\a",
        ' ends as "\\srv\\a" rather than four. The paths are wrapped in backslash-escaped quote
        ' marks, not plain quotes.
        tCmd.StartInfo.Arguments = "  " & xDgvConvertProviderPath.Replace("\", "\\") & " \""" & xDgvConvertProviderPath.Replace("\", "\\") & "TMP\\ 240:192 6 50 \""" & inFlvFilePath.Replace("\", "\\").Replace("\\\\", "\\") & "\""  \""" & inDgvFilePath.Replace("\", "\\").Replace("\\\\", "\\") & "\"" " 'substitute out all single backslash characters with double backslash...
        Try
            If ModuleAL.IsDebug = 1 Then
                ServiceAL.DebugException("Cmd", "脚本", tCmd.StartInfo.FileName & tCmd.StartInfo.Arguments, True, "=")
            End If
            tCmd.Start()
            Do Until tCmd.HasExited
            Loop
        Catch ex As Exception
            ErrorStr = ex.Message
            Return False
        Finally
            ' KillRunning sits in Finally here, so it also runs after a normal exit. HasExited is
            ' then True and nothing is killed.
            KillRunning(tCmd)
            tCmd.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Grabs xImageCount JPEG stills from an FLV, one FFmpeg run each. The first is taken at
    ''' inSelectTime seconds; the rest are spread evenly over the probed length.
    ''' </summary>
    Public Shared Function ConvertToImage(ByVal inFlvFilePath As String, ByVal inImageFilePath As String, Optional ByVal inSelectTime As Integer = 1, Optional ByVal inImageSize As String = "320x240") As Boolean
        If Not File.Exists(inFlvFilePath) Then
            ErrorStr = "找不到 FLV 源文件"
            Return False
        End If
        Dim finfo As New FileInfo(inFlvFilePath)
        If finfo.Length = 0 Then
            ErrorStr = " FLV 源文件大小为0"
            Return False
        End If


        ' The length comes from MPlayer's ID_LENGTH line. Zero, whether reported or missing, fails
        ' with a message instead of producing images.
        Dim tMInfo As MediaInfo = GetMediaInfo(inFlvFilePath)
        If tMInfo.Length > 0 Then
            ' The interval is the length divided by xImageCount, and image j is taken at j
            ' intervals, rounded up to whole milliseconds. Example: a length of 10 with 3 images
            ' gives 3.3333..., so image 1 is at Ceiling(3333.33)/1000 = 3.334 and image 2 at
            ' 6.667.
            Dim tAvrTime As Double = tMInfo.Length / xImageCount
            For j As Integer = 0 To xImageCount - 1
                Dim tCmd As New Process

                tCmd.StartInfo.UseShellExecute = False
                tCmd.StartInfo.CreateNoWindow = True
                tCmd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                tCmd.StartInfo.FileName = xConvertProviderPath & "FFMPEG.exe"

                If j = 0 Then
                    ' The first still goes to inImageFilePath exactly as given. The -t 0.1 limits
                    ' the read to a tenth of a second after the seek point.
                    tCmd.StartInfo.Arguments = "-i """ & inFlvFilePath & """ -y -f image2 -ss " & inSelectTime & " -t 0.1 -s " & inImageSize & " """ & inImageFilePath & """"
                Else

                    ''按照正常模式处理。保留单位后3位。
                    Dim tAvrPos As Double = Math.Ceiling(tAvrTime * j * 1000) / 1000
                    ' The last four characters of inImageFilePath are replaced by "_", a two-digit
                    ' index and ".JPG". So "thumb.jpg" gives "thumb_01.JPG", "thumb_02.JPG" and so
                    ' on. A path shorter than four characters makes Substring throw.
                    Dim tImageFN As String = inImageFilePath.Substring(0, inImageFilePath.Length - 4) & "_" & CStr(j).PadLeft(2, "0"c) & ".JPG"
                    tCmd.StartInfo.Arguments = "-i """ & inFlvFilePath & """ -y -f image2 -ss " & tAvrPos & " -s " & inImageSize & " """ & tImageFN & """"
                End If
                Try
                    If ModuleAL.IsDebug = 1 Then
                        ServiceAL.DebugException("Cmd", "脚本", tCmd.StartInfo.FileName & tCmd.StartInfo.Arguments, True, "=")
                    End If
                    tCmd.Start()
                    Do Until tCmd.HasExited
                    Loop
                Catch ex As Exception
                    ErrorStr = ex.Message
                    ' The first failed capture stops the loop. Images already written stay on
                    ' disk.
                    Return False
                Finally
                    tCmd.Dispose()
                End Try
            Next
        Else
            ErrorStr = "视频长度为0，无法截图"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Kills the process if it still runs. Kill throws if the process never started or has already
    ''' exited, so that error is swallowed here.
    ''' </summary>
    Private Shared Sub KillRunning(ByVal tCmd As Process)
        Try
            If Not tCmd.HasExited Then tCmd.Kill()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs MPlayer in identify mode on a media file and builds a MediaInfo from the ID_ lines it
    ''' prints. Keys that never appear stay at zero, which the converters treat as unknown.
    ''' </summary>
    Public Shared Function GetMediaInfo(ByVal inMediaFilePath As String) As MediaInfo
        Dim tCmd As New Process

        tCmd.StartInfo.UseShellExecute = False
        tCmd.StartInfo.CreateNoWindow = True
        tCmd.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        tCmd.StartInfo.FileName = xConvertProviderPath & "mplayer.exe"
        ' With -identify, MPlayer prints ID_ key=value lines, which are parsed below. The null
        ' codec with no frames reads the header only.
        tCmd.StartInfo.Arguments = " -identify """ & inMediaFilePath & """ -nosound -vc null -vo null -frames 0"
        tCmd.StartInfo.RedirectStandardOutput = True
        tCmd.Start()

        ' Standard output is read to the end before WaitForExit, so the child cannot stall on a
        ' full output pipe while this thread waits on it.
        Dim tReturnStr As String = tCmd.StandardOutput.ReadToEnd()
        tCmd.WaitForExit()
        tCmd.Dispose()
        Dim cWidth As String = "0"
        Dim cHeight As String = "0"
        Dim cLength As String = "0"
        Dim cFPS As String = "0"
        Dim cBit As String = "0"
        ' Lines end with LF or CR LF. If a key appears more than once, the last value wins.
        For Each line As String In Split(tReturnStr.Replace(vbCrLf, vbLf), vbLf)
            If line.StartsWith("ID_VIDEO_WIDTH=") Then
                ' Each Substring offset equals the length of its prefix. "ID_VIDEO_WIDTH=" is 15
                ' characters, so "ID_VIDEO_WIDTH=640" yields "640"; the same holds for 16, 10, 13
                ' and 17 below.
                cWidth = line.Substring(15, line.Length - 15)
            End If
            If line.StartsWith("ID_VIDEO_HEIGHT=") Then
                cHeight = line.Substring(16, line.Length - 16)
            End If
            If line.StartsWith("ID_LENGTH=") Then
                cLength = line.Substring(10, line.Length - 10)
            End If
            If line.StartsWith("ID_VIDEO_FPS=") Then
                cFPS = line.Substring(13, line.Length - 13)
            End If
            If line.StartsWith("ID_VIDEO_BITRATE=") Then
                cBit = line.Substring(17, line.Length - 17)
            End If
        Next

        Dim tMediaInfo As New MediaInfo
        With tMediaInfo
            ' CInt and CDbl throw InvalidCastException if the captured text cannot be converted,
            ' and this method does not catch it.
            .Width = CInt(cWidth)
            .Height = CInt(cHeight)
            .Length = CDbl(cLength)
            .FPS = CDbl(cFPS)
        End With
        Return tMediaInfo
    End Function

End Class

''' <summary>
''' Holds the media parameters passed between the probe and the converters. Every numeric setter
''' clamps negatives to zero, so any value read back is zero or positive.
''' </summary>
Public Class MediaInfo
    Private _Width As Integer = 0
    Private _Height As Integer = 0
    Private _Length As Double = 0
    Private _FPS As Double = 0
    Private _Bit As Integer = 0
    Private _ab As Integer
    Private _ar As Integer

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Values pass through the property setters, so negatives are clamped here too. AB and AR are
    ''' not set and stay at 0, which means the converters use their defaults.
    ''' </summary>
    Public Sub New(ByVal inWidth As Integer, ByVal inHeight As Integer, ByVal inLength As Double, ByVal inFPS As Double, ByVal inBit As Integer)
        With Me
            .Width = inWidth
            .Height = inHeight
            .Length = inLength
            .FPS = inFPS
            .BIT = inBit
        End With
    End Sub
    Public Property Width() As Integer
        Get
            Return Me._Width
        End Get
        Set(ByVal Value As Integer)
            Me._Width = Value
            If Me._Width < 0 Then
                Me._Width = 0
            End If
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return Me._Height
        End Get
        Set(ByVal Value As Integer)
            Me._Height = Value
            If Me._Height < 0 Then
                Me._Height = 0
            End If
        End Set
    End Property
    Public Property Length() As Double
        Get
            Return Me._Length
        End Get
        Set(ByVal Value As Double)
            Me._Length = Value
            If Me._Length < 0 Then
                Me._Length = 0
            End If
        End Set
    End Property
    Public Property FPS() As Double
        Get
            Return Me._FPS
        End Get
        Set(ByVal Value As Double)
            Me._FPS = Value
            If Me._FPS < 0 Then
                Me._FPS = 0
            End If
        End Set
    End Property
    Public Property BIT() As Integer
        Get
            Return Me._Bit
        End Get
        Set(ByVal Value As Integer)
            Me._Bit = Value
            If Me._Bit < 0 Then
                Me._Bit = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the size in FFmpeg's WxH form, for example "640x480", or "320x240" when either side
    ''' is zero.
    ''' </summary>
    Public ReadOnly Property WidthAndHeight() As String
        Get
            If Me.Width > 0 AndAlso Me.Height > 0 Then
                Return Me.Width & "x" & Me.Height
            End If
            Return "320x240"
        End Get
    End Property


    ''' <summary>
    ''' Audio bitrate. FFmpeg receives it as "-ab Nk" and Mencoder as "abr:br=N". Zero makes both
    ''' use 56.
    ''' </summary>
    Public Property AB() As Integer
        Get
            Return _ab
        End Get
        Set(ByVal value As Integer)
            _ab = value
            If _ab < 0 Then _ab = 0
        End Set
    End Property

    ''' <summary>
    ''' Audio sample rate, passed as -ar or -srate. Zero makes the FLV conversions use 22050.
    ''' </summary>
    Public Property AR() As Integer
        Get
            Return _ar
        End Get
        Set(ByVal value As Integer)
            _ar = value
            If _ar < 0 Then _ar = 0
        End Set
    End Property
End Class
