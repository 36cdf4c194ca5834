Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols

Public Class SubmitCommentHandler
    Inherits Zenvanex.Web.AjaxPage

    ''' <summary>
    ''' Saves a comment built from the request parameters against a media item. It returns the
    ''' provider's count result on success or the literal 'fail'.
    ''' </summary>
    Protected Overrides Function GetResponseString() As String

        Dim context As String = ""
        ' With no type parameter, the placeholder 'type' is kept, which selects standard media.
        Dim type As String = "type"
        Dim id As String = ""
        Dim pageSize As Integer = 10
        Dim name As String = ""
        Dim jsonString As String = ""
        If Request IsNot Nothing And Request.Params("type") IsNot Nothing And Request.Params("type") <> "" Then
            type = Request.Params("type").ToString()
        End If

        If Request.Params("id") IsNot Nothing Then
            id = Request.Params("id").ToString()
        End If

        If Request.Params("name") IsNot Nothing Then
            name = Request.Params("name").ToString()
        End If

        If Request.Params("pageSize") IsNot Nothing Then
            pageSize = Request.Params("pageSize").ToString()
        End If

        If Request.Params("msg") IsNot Nothing Then
            context = Request.Params("msg").ToString()
        End If


        'HDMedia,Media
        Dim isHDMedia As Boolean = IIf(type.ToLower() = "hdplayer", True, False)
        Dim comment As BLL.Comment.Comment = BLL.Comment.Provider.NewComment()

        ' id must be numeric. The HD or standard provider, chosen by type being 'hdplayer' in any
        ' case, maps it to the item's GUID string, and New Guid below needs that string in GUID
        ' form.
        id = If(isHDMedia, BLL.HDMedia.Provider.HDMedias.GetID2ByID(CInt(id)), BLL.Media.Provider.Medias.GetID2ByID(CInt(id)))

        comment.ArticleID = New Guid(id)
        comment.UserName = name
        comment.Context = context
        comment.IsHd = isHDMedia
        ' CommentIsApproved is read from appSettings as a string and converted implicitly to the
        ' Boolean flag.
        comment.IsApproved = System.Web.Configuration.WebConfigurationManager.AppSettings("CommentIsApproved")
        If BLL.Comment.Provider.Comments.CreateInstance(comment) Then
            jsonString = BLL.Comment.Provider.Comments.GetCountById(id, pageSize, isHDMedia)
        Else
            jsonString = "fail"
        End If

        Return jsonString

    End Function

End Class
