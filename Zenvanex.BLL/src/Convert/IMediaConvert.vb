' Declares the fields of one media conversion job: the file, the server and converter handling it,
' its state, upload time, media kind and HD flag.
Imports Zenvanex.DAL

Imports Zenvanex.DAL.ComponentModel
Imports System

Namespace Convert
    Public Interface IMediaConvert

#Region "属性"

        Property ID() As Guid
        Property FileName() As String
        '服务器的id
        Property ServerID() As Guid
        '操作的类型
        Property CurrentExt() As String
        '上传的状态
        Property IsConverted() As Integer
        '上传的时间
        Property UploadDate() As Date

        '转换服务器编号
        Property ConvertIndex() As Integer

        '媒体类型
        Property MediaType() As Integer

        Property ImageTime() As Integer

        Property Type() As Integer

        '是否高清
        Property IsHD() As Boolean

        '服务器类型 ',web 0,data 1,convert 2,files 3,record 4
        Property ServerNum() As Integer
#End Region

    End Interface


End Namespace
