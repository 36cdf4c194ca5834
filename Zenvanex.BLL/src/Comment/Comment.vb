' Holds one comment as a data object for the DT_Comment table, built on DataBase and exposed
' through IComment. Each property pairs a private field with a DataAttribute column index from 0
' to 8, with ID at index 0 as the key. Every setter except ID's passes that same index to Updated.
' Columns returns 9 to match those nine indexes, so adding or removing a property means changing
' the attribute, the Updated call and the count together.
Imports Zenvanex.DAL
Imports ZenvaNex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel

Namespace Comment

    ''' <summary>
    ''' The column order here differs from the field declaration order: for example, Title is
    ''' declared before Context but carries index 7 against Context's 3.
    ''' </summary>
    Public Class Comment
        Inherits DataBase
        Implements IComment


        ''' <summary>
        ''' Each new object gets its own GUID, so a comment has a key before it is stored. Assigning
        ''' ID replaces it.
        ''' </summary>
        Private _ID As Guid = Guid.NewGuid()
        Private _ArticleID As Guid
        Private _ArticleType As Integer
        Private _UserName As String
        Private _Title As String
        Private _Context As String
        ''' <summary>
        ''' Uses the local clock at construction, not UTC, so an unset CreationDate records when the
        ''' object was built rather than when it was saved.
        ''' </summary>
        Private _CreationDate As DateTime = Date.Now
        Private _IsApproved As Boolean
        Private _IsHd As Boolean


        ''' <summary>
        ''' 评论ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(0, DataType.Key)> _
        <EditAttribute(True, "评论ID", True, EditTagType.HiddenField)> _
        Public Property ID() As Guid Implements IComment.ID
            Get
                Return _ID
            End Get
            Set(ByVal Value As Guid)
                ' This setter calls no Updated, so changing the key alone reports no changed
                ' column index.
                _ID = Value
            End Set
        End Property
        ''' <summary>
        ''' 视频ID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(1)> _
        <EditAttribute(True, "视频ID", True, EditTagType.HiddenField)> _
        Public Property ArticleID() As System.Guid Implements IComment.ArticleID
            Get
                Return _ArticleID
            End Get
            Set(ByVal Value As System.Guid)
                _ArticleID = Value
                ' The number passed here must equal the DataAttribute index above, or the change
                ' would be reported against a different column than the one assigned.
                Updated(1)
            End Set
        End Property

        ''' <summary>
        ''' 文章类型
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(2)> _
        <EditAttribute(True, "文章类型", True, EditTagType.HiddenField)> _
        Public Property ArticleType() As Integer Implements IComment.ArticleType
            Get
                Return _ArticleType
            End Get
            Set(ByVal Value As Integer)
                _ArticleType = Value
                Updated(2)
            End Set
        End Property

        ''' <summary>
        ''' 评论内容
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(3)> _
        <EditAttribute(True, "评论内容", True, EditTagType.HiddenField)> _
        Public Property Context() As String Implements IComment.Context
            Get
                Return _Context
            End Get
            Set(ByVal Value As String)
                _Context = Value
                Updated(3)
            End Set
        End Property

        ''' <summary>
        ''' 创建时间
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(4)> _
        <EditAttribute(True, "创建时间", True, EditTagType.HiddenField)> _
        Public Property CreationDate() As Date Implements IComment.CreationDate
            Get
                Return _CreationDate
            End Get
            Set(ByVal Value As Date)
                _CreationDate = Value
                Updated(4)
            End Set
        End Property

        ''' <summary>
        ''' 是否审核
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(5)> _
        <EditAttribute(True, "是否审核", True, EditTagType.HiddenField)> _
        Public Property IsApproved() As Boolean Implements IComment.IsApproved
            Get
                Return _IsApproved
            End Get
            Set(ByVal Value As Boolean)
                _IsApproved = Value
                Updated(5)
            End Set
        End Property
        ''' <summary>
        ''' 是否高清
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(6)> _
        <EditAttribute(True, "是否高清", True, EditTagType.HiddenField)> _
        Public Property IsHd() As Boolean Implements IComment.IsHd
            Get
                Return _IsHd
            End Get
            Set(ByVal Value As Boolean)
                _IsHd = Value
                Updated(6)
            End Set
        End Property

        ''' <summary>
        ''' 评论标题
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(7)> _
        <EditAttribute(True, "评论标题", True, EditTagType.HiddenField)> _
        Public Property Title() As String Implements IComment.Title
            Get
                Return _Title
            End Get
            Set(ByVal Value As String)
                _Title = Value
                Updated(7)
            End Set
        End Property

        ''' <summary>
        ''' 用户名
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DataAttribute(8)> _
        <EditAttribute(True, "用户名", True, EditTagType.HiddenField)> _
        Public Property UserName() As String Implements IComment.UserName
            Get
                Return _UserName
            End Get
            Set(ByVal Value As String)
                _UserName = Value
                Updated(8)
            End Set
        End Property


        ''' <summary>
        ''' Returns 9 for indexes 0 through 8. A new DataAttribute column needs this count raised to
        ''' match.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 9
            End Get
        End Property

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_Comment"
            End Get
        End Property

    End Class

End Namespace
