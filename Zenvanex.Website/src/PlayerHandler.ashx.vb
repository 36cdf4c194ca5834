Imports System
Imports System.Web
Imports System.Web.Services
Imports ZenvaNex
Imports Zenvanex.BLL
Imports Zenvanex.Web
Public Class PlayerHandler
     Inherits Zenvanex.Web.AjaxPage
    Protected Overrides Function GetResponseString() As String
        Dim fun As String
        Dim type As String = Request.Params("type")
        ' Taken from the query string and converted implicitly to Integer, then handed to the
        ' provider calls below and to ActionHandler, which takes it as a String.
        Dim id As Integer = Request.Params("id")
        Dim msg As String = ""
        Dim isApp As Boolean
        fun = Request.Params("func")
        ' Without a func parameter the request is a play request, so the handler checks approval
        ' and updates the play count; with func it is a user action, which goes to ActionHandler.
        If ZenvaNex.String.IsNullOrEmpty(fun) Then
            Select Case type.ToLower()
                Case "player"
                    ' A present isApp value that converts to True returns "success" at once,
                    ' skipping both the approval check and the count update below.
                    If Not Request.Params("isApp") Is Nothing Then
                        isApp = Request.Params("isApp")
                        If isApp Then
                            msg = "success"
                            Exit Select
                        End If
                    End If
                    ' Unapproved media get the "video not approved, cannot play" text and are
                    ' never counted; only approved ids reach UpdateMediaCount.
                    If Not Media.Provider.Medias.IsApproved(id) Then
                        msg = "视频未审核,不能播放!"
                        Exit Select
                    End If
                    ' The result string is "success" or "fail" depending on the Boolean the count
                    ' update returns; Exit Select and the Else both end at End Select.
                    If Media.Provider.Medias.UpdateMediaCount(id) Then
                        msg = "success"
                        Exit Select
                    Else
                        msg = "fail"
                    End If
                ' Same sequence as the "player" case but against HDMedias, so standard and HD
                ' media keep separate approval flags and counts.
                Case "hdplayer"


                    If Not Request.Params("isApp") Is Nothing Then
                        isApp = Request.Params("isApp")
                        If isApp Then
                            msg = "success"
                            Exit Select
                        End If
                    End If
                    If Not HDMedia.Provider.HDMedias.IsApproved(id) Then
                        msg = "视频未审核,不能播放!"
                        Exit Select
                    End If
                    If HDMedia.Provider.HDMedias.UpdateMediaCount(id) Then
                        msg = "success"
                        Exit Select
                    Else
                        msg = "fail"
                    End If
            End Select
            ' An unrecognised type matches no case, so msg stays empty and an empty string is
            ' returned.
            Return msg
        Else
            Return ActionHandler(fun, id, type)
        End If
    End Function
    ''' <summary>
    ''' Dispatches first on type (default "player") and then on func, calling the standard or HD
    ''' provider; any type or func pair not listed falls through to the final Return and yields the
    ''' empty string.
    ''' </summary>
    Public Function ActionHandler(ByVal fun As String, ByVal id As String, Optional ByVal type As String = "player") As String
        Dim msg As String = ""
        Dim result As Boolean = False
        Select Case type.ToLower()
            Case "player"
                Select Case fun.ToLower
                    Case "ding"
                        ' Sustain and Tread return the text sent straight back to the client for
                        ' the "ding" and "cai" actions.
                        msg = Media.Provider.Medias.Sustain(id)
                    Case "cai"
                        msg = Media.Provider.Medias.Tread(id)
                    Case "collect"
                        Dim url As String = Request.Params("url")
                        Dim userName As String = User.Identity.Name
                        Dim mediaItem As Media.Media = Media.Provider.Medias.GetMediaById(id)
                        Dim packItem As Pack.Pack = Pack.Provider.NewPack()
                        packItem.UserName = userName
                        ' Only the part before the first comma is stored: "a.flv,b.flv" becomes
                        ' "a.flv", while ",b.flv" (comma at index 0) fails the > 0 test and is
                        ' kept whole.
                        If url.IndexOf(",") > 0 Then
                            packItem.Url = url.Split(",")(0)
                        Else
                            packItem.Url = url
                        End If

                        packItem.Title = mediaItem.Name
                        packItem.Tag = mediaItem.Tag
                        packItem.MediaID = id
                        packItem.IsHD = False
                        ' The existence check comes before CreateInstance so a user cannot save
                        ' the same media twice, and the already-saved text is returned instead of
                        ' a Boolean string.
                        If Pack.Provider.Packs.IsExist(packItem) Then
                            Return "该视频您已经收藏过了!"
                        End If
                        Dim temp As Boolean = Pack.Provider.Packs.CreateInstance(packItem)
                        msg = temp.ToString()
                        ' The pack count is raised only when creation succeeded, and it is keyed
                        ' by the media's ID2 rather than the id used for lookup.
                        If msg = "True" Then
                            Media.Provider.Medias.UpdatePackCountByID2(mediaItem.ID2.ToString)
                        End If
                    Case "friend"
                        Dim userName As String = User.Identity.Name
                        Dim mediaItem As Media.Media = Media.Provider.Medias.GetMediaById(id)
                        ' Blocks the request when the signed-in user uploaded this media, because
                        ' the friend added would be the user themself.
                        If userName = mediaItem.UserName Then
                            Return "您不能添加自己为好友!"
                        End If
                        Dim [friend] As UserFriend.UserFriend = UserFriend.Provider.NewFriend()
                        [friend].UserName = userName
                        [friend].FriendName = mediaItem.UserName
                        ' The new friend is set as the provider's Data before the parameterless
                        ' CreateInstance is called, so this order is required.
                        UserFriend.Provider.UserFriends.Data = [friend]
                        msg = UserFriend.Provider.UserFriends.CreateInstance
                    Case "init"
                        Dim mediaItem As Media.Media = Media.Provider.Medias.GetMediaById(id)
                        Dim jsonArray As New System.Text.StringBuilder()

                        ' Produces a one-element JSON array of counters, e.g. [{Dig…, Pai…,
                        ' Point…, PointCount…, TotalView…, CommentCount…}]; only the first Append
                        ' gets True.
                        jsonArray.Append("[")
                        jsonArray.Append("{")
                        Append(jsonArray, "Dig", mediaItem.DigCount, True)
                        Append(jsonArray, "Pai", mediaItem.PaiCount, False)
                        Append(jsonArray, "Point", mediaItem.Point, False)
                        Append(jsonArray, "PointCount", mediaItem.PointCount, False)
                        Append(jsonArray, "TotalView", mediaItem.TotalView, False)
                        Append(jsonArray, "CommentCount", mediaItem.CommentCount, False)
                        jsonArray.Append("}")
                        jsonArray.Append("]")
                        Return jsonArray.ToString()
                    Case "point"
                        Dim count As Integer = Request.Params("val")
                        Dim userName As String = User.Identity.Name
                        ' Builds a visit record of user, client IP, time, media id and the non-HD
                        ' flag; UpdateIsPoint decides from it whether this rating is accepted.
                        Dim visit As VisitIPList.IVisitIPList = VisitIPList.Provider.NewVisitIPList()
                        visit.UserName = userName
                        visit.IPAddress = Me.Request.UserHostAddress
                        visit.CreationDate = DateTime.Now
                        visit.MediaID = id
                        visit.IsHD = False
                        Dim [error] As String = VisitIPList.Provider.VisitIPLists.UpdateIsPoint(visit)
                        ' UpdateIsPoint returns the text "True" to allow the rating; any other
                        ' text is sent back unchanged as the reason.
                        If [error] = "True" Then
                            result = Media.Provider.Medias.Point(id, count)
                        Else
                            Return [error]
                        End If
                        ' The Boolean from Point is returned through the String return type, so
                        ' the client sees "True" or "False".
                        Return result
                End Select
            Case "hdplayer"
                Select Case fun.ToLower
                    Case "ding"
                        msg = HDMedia.Provider.HDMedias.Sustain(id)
                    Case "cai"
                        msg = HDMedia.Provider.HDMedias.Tread(id)
                    ' HD favourites use the same comma trimming and duplicate check as above, but
                    ' they are stored with IsHD = True and counted on HDMedias.
                    Case "collect"
                        Dim url As String = Request.Params("url")
                        Dim userName As String = User.Identity.Name
                        Dim mediaItem As HDMedia.HDMedia = HDMedia.Provider.HDMedias.GetMediaById(id)
                        Dim packItem As Pack.Pack = Pack.Provider.NewPack()
                        packItem.UserName = userName
                        If url.IndexOf(",") > 0 Then
                            packItem.Url = url.Split(",")(0)
                        Else
                            packItem.Url = url
                        End If

                        packItem.Title = mediaItem.Name
                        packItem.Tag = mediaItem.Tag
                        packItem.MediaID = id
                        packItem.IsHD = True
                        If Pack.Provider.Packs.IsExist(packItem) Then
                            Return "该视频您已经收藏过了!"
                        End If
                        Dim temp As Boolean = Pack.Provider.Packs.CreateInstance(packItem)
                        msg = temp.ToString()
                        If msg = "True" Then
                            HDMedia.Provider.HDMedias.UpdatePackCountByID2(mediaItem.ID2.ToString)
                        End If
                    Case "friend"
                        Dim userName As String = User.Identity.Name
                        Dim mediaItem As HDMedia.HDMedia = HDMedia.Provider.HDMedias.GetMediaById(id)
                        If userName = mediaItem.UserName Then
                            Return "您不能添加自己为好友!"
                        End If
                        Dim [friend] As UserFriend.UserFriend = UserFriend.Provider.NewFriend()
                        [friend].UserName = userName
                        [friend].FriendName = mediaItem.UserName
                        UserFriend.Provider.UserFriends.Data = [friend]
                        msg = UserFriend.Provider.UserFriends.CreateInstance
                    Case "init"
                        ' Typed as Media.IMedia, so the same counter properties serve the HD
                        ' record and the JSON matches the "player" case.
                        Dim mediaItem As Media.IMedia = HDMedia.Provider.HDMedias.GetMediaById(id)
                        Dim jsonArray As New System.Text.StringBuilder()

                        jsonArray.Append("[")
                        jsonArray.Append("{")
                        Append(jsonArray, "Dig", mediaItem.DigCount, True)
                        Append(jsonArray, "Pai", mediaItem.PaiCount, False)
                        Append(jsonArray, "Point", mediaItem.Point, False)
                        Append(jsonArray, "PointCount", mediaItem.PointCount, False)
                        Append(jsonArray, "TotalView", mediaItem.TotalView, False)
                        Append(jsonArray, "CommentCount", mediaItem.CommentCount, False)
                        jsonArray.Append("}")
                        jsonArray.Append("]")
                        Return jsonArray.ToString()
                    Case "point"
                        Dim count As Integer = Request.Params("val")
                        Dim userName As String = User.Identity.Name
                        Dim visit As VisitIPList.IVisitIPList = VisitIPList.Provider.NewVisitIPList()
                        visit.UserName = userName
                        visit.IPAddress = Me.Request.UserHostAddress
                        visit.CreationDate = DateTime.Now
                        visit.MediaID = id
                        ' IsHD = True keeps HD rating visits apart from standard ones, so voting
                        ' on one does not count against the other.
                        visit.IsHD = True
                        Dim [error] As String = VisitIPList.Provider.VisitIPLists.UpdateIsPoint(visit)
                        If [error] = "True" Then
                            result = HDMedia.Provider.HDMedias.Point(id, count)
                        Else
                            Return [error]
                        End If
                        Return result
                End Select
        End Select
        ' Reached by "ding", "cai", "collect" and "friend", and by any func not listed, which
        ' returns the empty string.
        Return msg
    End Function

End Class
