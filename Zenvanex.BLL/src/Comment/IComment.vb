Imports Zenvanex.DAL

Imports Zenvanex.DAL.ComponentModel
Imports System

Namespace Comment
    ''' <summary>
    ''' Comment on an article, keyed by its own Guid ID and pointing to the article by ArticleID.
    ''' </summary>
    Public Interface IComment

#Region "Comment 成员"


        Property ID() As System.Guid

        ''' <summary>
        '''文章ID
        ''' </summary>
        Property ArticleID() As System.Guid

        ''' <summary>
        '''文章类型
        ''' </summary>
        Property ArticleType() As Integer

        ''' <summary>
        '''用户名
        ''' </summary>
        Property UserName() As String

        ''' <summary>
        '''标题
        ''' </summary>
        Property Title() As String

        ''' <summary>
        '''内容
        ''' </summary>
        Property Context() As String

        ''' <summary>
        '''创建时间
        ''' </summary>
        Property CreationDate() As System.DateTime

        ''' <summary>
        '''是否通过审核
        ''' </summary>
        Property IsApproved() As Boolean

        ''' <summary>
        ''' The same HD flag that Pack and VisitIPList records carry.
        ''' </summary>
        Property IsHd() As Boolean

#End Region

    End Interface


End Namespace
