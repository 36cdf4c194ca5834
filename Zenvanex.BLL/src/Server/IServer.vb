' Declares a server record: its role, domain, FMS path and file path, whether it is running, and
' its last active time. The Type property names the Media namespace's ServerType explicitly, not
' the identically laid-out ServerType declared below in this namespace.
Imports Zenvanex.BLL.Media.ServerType
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports System
Imports System.IO
Imports Zenvanex.BLL.Media

Namespace Server
    Public Interface IServer

#Region "属性"

        Property ID() As Guid

        '网页,数据,转换,文件,
        Property Type() As Zenvanex.BLL.Media.ServerType

        '域名
        Property Domain() As String

        'FMS服务器地址
        Property FMSPath As String

        '文件服务器地址
        Property Path() As String

        '是否运行
        Property Running() As Boolean

        '最后激活时间
        Property LastActiveTime() As Date

#End Region

    End Interface

    <ZenvaNex.ComponentModel.Edit(True, "{Web:网页服务器,Data:数据服务器,Converter:转换服务器,Files:文件服务器,Recorder:录制服务器}", False, ZenvaNex.ComponentModel.EditTagType.None, False)> _
    Public Enum ServerType As Byte
        Web
        Data
        Converter
        Files
        Recorder
    End Enum

End Namespace
