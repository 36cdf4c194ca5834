Imports ZenvaNex
Imports ZenvaNex.ComponentModel
Imports ZenvaNex.Activator
Imports Zenvanex.DAL
Namespace Comment

    ''' <summary>
    ''' Business operations on comments. Approval and creation both fill Data before writing, so
    ''' Data holds the record being saved.
    ''' </summary>
    Public Class Comments
        Inherits InstancesBase

#Region "Override"

        Private _comment As Comment

        Public Overrides Property Data() As IData
            Get
                ' Created on first read, so Data never returns Nothing.
                If _comment Is Nothing Then
                    _comment = New Comment
                End If
                Return _comment
            End Get
            Set(ByVal Value As IData)
                ' CType throws InvalidCastException if any IData other than Comment is assigned.
                _comment = CType(Value, Comment)
            End Set
        End Property

#End Region

        Public Function AuthentComment(commentID As String, Optional auth As Boolean = True) As Boolean
            Dim authComment As Comment = Provider.NewComment()
            ' New Guid throws on Nothing or a string that is not a Guid.
            authComment.ID = New Guid(commentID)
            ' Loads the stored row first, so only IsApproved changes. Returns False, without
            ' writing, when no comment has this ID.
            If (sqlOp.SelectSingle(authComment, True)) Then
                ' auth defaults to True; pass False to withdraw approval.
                authComment.IsApproved = auth
                Data = authComment
                Return Me.UpdateInstance(True)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' 记录评论日志
        ''' </summary>
        ''' <param name="idate"></param>
        ''' <param name="type"></param>
        ''' <param name="where"></param>
        ''' <remarks></remarks>
        Public Overrides Sub WriteLog(ByVal idate As IData, ByVal type As LogType, Optional where As String = "")
            BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub


        Public Function GetCountById(ByVal id As String, ByVal pageSize As Integer, Optional ByVal isHD As Boolean = False) As Integer
            Dim list = New ArrayList
            list.Add(New SqlWhereParam("ArticleID", id, SqlWhereType.Equal, LogicType.Or))
            list.Add(New SqlWhereParam("ishd", isHD))

            Dim count As Integer = 1
            ' Only page 1 is fetched and its rows are discarded. The result is whatever count
            ' holds after the call, starting from 1.
            GetPageInstanceByWhereList(1, pageSize, count, list, "CreationDate DESC")
            Return count
        End Function

        ''' <summary>
        ''' One media's comments (ArticleID = the media's ID2), newest first.
        ''' </summary>
        Public Function GetCommentByArticleID(ByVal articleID As String) As DataTable
            Dim list = New ArrayList
            list.Add(New SqlWhereParam("ArticleID", articleID))
            Return SelectsInstance(list, "CreationDate DESC")
        End Function

        Function CreateInstance(ByVal idate As IData) As Object
            Dim newComment As Comment = idate

            ' Counters and the log are touched only when the insert affected at least one row.
            Dim ret As Boolean = sqlOp.Insert(idate) > 0

            If ret Then
                ' HD comments update the HD media counter, all others the regular media counter.
                If (newComment.IsHd) Then
                    BLL.HDMedia.Provider.HDMedias.UpdateCommentCountByID2(newComment.ArticleID.ToString())
                Else
                    BLL.Media.Provider.Medias.UpdateCommentCountByID2(newComment.ArticleID.ToString())
                End If
                BLL.UserData.Provider.UserDatas.UpdateCommentCountByUser(newComment.UserName)
                BLL.DTCount.Provider.CountService.UpdateCommentCount(Date.Now)

                WriteLog(idate, LogType.Add)
            End If

            ' The Boolean result is returned boxed as Object.
            Return ret
        End Function

    End Class

    Public Class Provider
        Inherits ProviderBase
        Private Shared _Instance As Provider

        Private Sub New()
            MyBase.New("BLL", "Comment")
        End Sub

        ''' <summary>
        ''' Runs once per AppDomain. With the private constructor, this makes _Instance the only
        ''' Provider.
        ''' </summary>
        Shared Sub New()
            _Instance = New Provider
        End Sub

        Public Shared ReadOnly Property Comments() As Comments
            Get
                Return _Instance.GetInstance(Of Comments)("Comments")
            End Get
        End Property

        Public Shared Function NewComment() As IComment
            Return _Instance.NewInstance(Of Comment)("Comment")
        End Function
    End Class

End Namespace
