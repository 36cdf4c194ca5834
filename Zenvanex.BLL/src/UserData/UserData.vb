' Maps one row of DT_Media_UserData, which holds per-user counters and profile fields, keyed by
' UserName. As in the User record, each property's DataAttribute position matches its Updated
' call, so the DataBase base class knows which columns changed. The counters start at zero and are
' raised one at a time by UserDatas.
Imports System
Imports System.ComponentModel
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Namespace UserData
    ''' <summary>
    ''' 创作者多媒体信息
    ''' </summary>
    Public Class UserData
        Inherits Zenvanex.DAL.DataBase
        Implements IUserData

        ''' <summary>
        ''' 专辑总数
        ''' </summary>
        <DataAttribute(1, DataType.Normal)> _
        <Edit(True, "专辑总数", True, EditTagType.TextBox, False)> _
        Public Property AlbumCount() As Int32 Implements [IUserData].AlbumCount
            Get
                Return _AlbumCount
            End Get
            Set(ByVal value As Int32)
                _AlbumCount = value
                ' Updated takes the same position as the DataAttribute.
                ' UserDatas.UpdateAlbumCountByUser adds 1 and saves.
                Me.Updated(1)
            End Set
        End Property
        Private _AlbumCount As Int32
        ''' <summary>
        ''' 评论总数
        ''' </summary>
        <DataAttribute(2, DataType.Normal)> _
        <Edit(True, "评论总数", True, EditTagType.TextBox, False)> _
        Public Property CommentCount() As Int32 Implements [IUserData].CommentCount
            Get
                Return _CommentCount
            End Get
            Set(ByVal value As Int32)
                _CommentCount = value
                ' Raised by UpdateCommentCountByUser, which skips empty and anonymous names.
                Me.Updated(2)
            End Set
        End Property
        Private _CommentCount As Int32
        ''' <summary>
        ''' 公司名称
        ''' </summary>
        <DataAttribute(3, DataType.Normal)> _
        <Edit(True, "公司名称", True, EditTagType.TextBox, False)> _
        Public Property Company() As String Implements [IUserData].Company
            Get
                Return _Company
            End Get
            Set(ByVal value As String)
                _Company = value
                Me.Updated(3)
            End Set
        End Property
        Private _Company As String
        ''' <summary>
        ''' 视频文件总数
        ''' </summary>
        <DataAttribute(4, DataType.Normal)> _
        <Edit(True, "视频文件数", True, EditTagType.TextBox, False)> _
        Public Property MediaCount() As Int32 Implements [IUserData].MediaCount
            Get
                Return _MediaCount
            End Get
            Set(ByVal value As Int32)
                _MediaCount = value
                ' Raised by one for each call to UpdateMedaiCountByUser.
                Me.Updated(4)
            End Set
        End Property
        Private _MediaCount As Int32
        ''' <summary>
        ''' 用户访问地址
        ''' </summary>
        <DataAttribute(5, DataType.Normal)> _
        <Edit(True, "访问路径", True, EditTagType.TextBox, False)> _
        Public Property Url() As String Implements [IUserData].Url
            Get
                Return _Url
            End Get
            Set(ByVal value As String)
                _Url = value
                Me.Updated(5)
            End Set
        End Property
        ''' <summary>
        ''' A plain stored string. Nothing in this file builds or checks it.
        ''' </summary>
        Private _Url As String

        ''' <summary>
        ''' 用户名
        ''' </summary>
        <DataAttribute(0, DataType.PrimaryKey)> _
        <Edit(True, "用户名", True, EditTagType.TextBox, False)> _
        Public Property UserName() As String Implements [IUserData].UserName
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                ' UserName is the primary key at position 0 even though it is declared last.
                ' Position order, not declaration order, defines the mapping.
                _UserName = value
                Me.Updated(0)
            End Set
        End Property
        Private _UserName As String
        ''' <summary>
        ''' 列数
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                ' Counts positions 0 through 5, so it must grow with each new mapped property.
                Return 6
            End Get
        End Property
        ''' <summary>
        ''' 表名
        ''' </summary>
        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_Media_UserData"
            End Get
        End Property


    End Class
End Namespace
