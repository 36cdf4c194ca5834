Imports System.Globalization
Imports System.Xml

''' <summary>
''' The service's settings. LoadConfig reads them from DT_ConvertServer.Config beside the exe, the
''' file DT_Setting writes: root appSettings, one add key/value per setting, keys without case.
''' </summary>
Public Module ModuleAL
    ''' <summary>Poll period in milliseconds; the file gives it in seconds.</summary>
    Public TimerInterval As Double = 10000
    Public MaxThread As Integer = 1
    ''' <summary>Above 0 writes the Debug log; 1 also writes the Cmd log.</summary>
    Public IsDebug As Integer = 0
    Public ConnStr As String = ""

    ' Folders end with a path separator; file names are appended to them.
    Public xVideoFilePath As String = ""
    Public xImageFilePath As String = ""
    Public xFlvPath As String = ""
    Public x3gpPath As String = ""
    Public xDgvPath As String = ""
    Public xDgpPath As String = ""
    Public xmp4Path As String = ""
    Public xDgvURL As String = ""
    Public xConvertProviderPath As String = ""
    Public xDgvConvertProviderPath As String = ""

    Public xIsTo3GP As Boolean = False
    Public xIsToDGV As Boolean = False
    Public xIsToMP4 As Boolean = False
    Public xImageCount As Integer = 1

    Public xFlvMediaInfo As New MediaInfo()
    Public xFlvMediaInfo_HD As New MediaInfo()
    Public x3GPMediaInfo As New MediaInfo()
    Public x3GPMediaInfo_HD As New MediaInfo()

    ''' <summary>Thumbnail size; 0 takes the FLV profile's size. The file has no key for them.</summary>
    Public xImageWidth As Integer = 0
    Public xImageHeight As Integer = 0
    ''' <summary>Deletes the upload after a successful conversion. The file has no key for it.</summary>
    Public IsDeleteVideoFile As Boolean = False

    ''' <summary>
    ''' Reads the settings. False when the file is missing or malformed or lacks a setting.
    ''' </summary>
    Public Function LoadConfig(Optional ByVal inConfigPath As String = Nothing) As Boolean
        If inConfigPath Is Nothing Then inConfigPath = My.Application.Info.DirectoryPath & "\DT_ConvertServer.Config"
        Try
            Dim doc As New XmlDocument()
            doc.Load(inConfigPath)
            If doc.DocumentElement.Name <> "appSettings" Then Return False
            Dim cfg As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each settingNode As XmlNode In doc.DocumentElement.ChildNodes
                If settingNode.NodeType = XmlNodeType.Element AndAlso settingNode.Name.ToLower = "add" Then
                    Dim keyAttribute As XmlAttribute = settingNode.Attributes("key")
                    Dim valueAttribute As XmlAttribute = settingNode.Attributes("value")
                    If keyAttribute IsNot Nothing AndAlso valueAttribute IsNot Nothing Then cfg(keyAttribute.Value) = valueAttribute.Value
                End If
            Next
            ' DT_Setting writes Windows folders ("\"); they are read as this system's paths.
            Dim folder = Function(key As String) cfg(key).Replace("\"c, IO.Path.DirectorySeparatorChar)

            TimerInterval = CDbl(cfg("TimerInterval")) * 1000
            MaxThread = CInt(cfg("MaxThread"))
            IsDebug = CInt(cfg("IsDebug"))
            ConnStr = cfg("ConnStr")
            xVideoFilePath = folder("VideoFilePath")
            xImageFilePath = folder("ImageFilePath")
            xFlvPath = folder("FlvPath")
            x3gpPath = folder("3gpPath")
            xDgvPath = folder("DgvPath")
            xDgpPath = folder("DgpPath")
            xmp4Path = folder("MP4Path")
            xDgvURL = cfg("DgvUrl")
            xConvertProviderPath = folder("ConvertProviderPath")
            xDgvConvertProviderPath = folder("DgvConvertProviderPath")
            xIsTo3GP = cfg("IsTo3GP") = "1"
            xIsToDGV = cfg("IsToDGV") = "1"
            xIsToMP4 = cfg("IsToMP4") = "1"
            xImageCount = CInt(cfg("ImageCount"))
            xFlvMediaInfo = ParseMediaInfo(cfg("FlvMeidaInfo"))
            xFlvMediaInfo_HD = ParseMediaInfo(cfg("HD_FlvMeidaInfo"))
            x3GPMediaInfo = ParseMediaInfo(cfg("3gpMeidaInfo"))
            x3GPMediaInfo_HD = ParseMediaInfo(cfg("HD_3gpMeidaInfo"))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' "-ab,-ar,-b,-r,-s" as the settings tool gives them, e.g. "56,22050,500,15,320x240". A missing
    ''' or bad part is 0, which the converters read as their default.
    ''' </summary>
    Public Function ParseMediaInfo(ByVal inValue As String) As MediaInfo
        Dim parts() As String = inValue.Split(","c)
        Dim info As New MediaInfo()
        info.AB = CInt(PartValue(parts, 0))
        info.AR = CInt(PartValue(parts, 1))
        info.BIT = CInt(PartValue(parts, 2))
        info.FPS = PartValue(parts, 3)
        If parts.Length > 4 Then
            Dim size() As String = parts(4).ToLower().Split("x"c)
            If size.Length = 2 Then
                info.Width = CInt(PartValue(size, 0))
                info.Height = CInt(PartValue(size, 1))
            End If
        End If
        Return info
    End Function

    Private Function PartValue(ByVal parts() As String, ByVal index As Integer) As Double
        Dim value As Double = 0
        If index < parts.Length AndAlso Double.TryParse(parts(index).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then Return value
        Return 0
    End Function
End Module
