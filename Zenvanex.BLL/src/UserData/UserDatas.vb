' Reads and bumps per-user media counters. A missing record is created on first access, so the
' counter updates always have a row to change.
Imports Zenvanex.DAL.ComponentModel
Imports Zenvanex.DAL
Namespace UserData
    Public Class UserDatas
        Inherits Zenvanex.DAL.InstancesBase
        Private userdata As UserData
        Public Overrides Sub WriteLog(ByVal idate As Zenvanex.DAL.IData, ByVal type As LogType, Optional ByVal where As String = "")

            Zenvanex.BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub
        Public Overrides Property Data() As Zenvanex.DAL.IData
            Get
                If userdata Is Nothing Then
                    userdata = New UserData
                End If
                Return userdata
            End Get
            Set(ByVal value As Zenvanex.DAL.IData)
                userdata = value
            End Set
        End Property

        ''' <summary>
        ''' Inserts through sqlOp and logs an Add only when at least one row was written. The
        ''' Boolean result is returned boxed as an Object.
        ''' </summary>
        Overloads Function CreateInstance(ByVal idate As Zenvanex.DAL.IData) As Object
            Dim result As Boolean = CBool(Me.sqlOp.Insert(idate) > 0)
            If result Then
                Me.WriteLog(idate, LogType.Add)
            End If
            Return result
        End Function

        ''' <summary>
        '''  根据用户名获取用户的多媒体信息
        ''' </summary>
        ''' <param name="userName">用户名</param>
        ''' <returns>多媒体实体</returns>
        Function GetUserDateByUserName(ByVal userName As String) As UserData
            Dim userdata As UserData = Provider.NewUserData
            userdata.UserName = userName
            Me.Data = userdata
            ' When no row exists for this user, an empty record is inserted and the method calls
            ' itself to reload it. If the insert fails, the unsaved object with zero counters is
            ' returned.
            If Me.SelectSingleInstance() = False Then
                If CBool(Me.CreateInstance(userdata)) = False Then
                    Return userdata
                End If
                Return GetUserDateByUserName(userName)
            Else
                Return userdata
            End If

        End Function

        ''' <summary>
        ''' 更新多媒体文件数
        ''' </summary>
        ''' <param name="name">用户名</param>
        Public Sub UpdateMedaiCountByUser(ByVal name As String)
            If ZenvaNex.String.IsNullOrEmpty(name) Then
                Return
            End If
            Dim userdata As UserData = Me.GetUserDateByUserName(name)
            ' The lookup has already put the returned object into Data, so this writes the same
            ' name onto the same record.
            Me.userdata.UserName = name
            userdata.MediaCount += 1
            ' Assigns the field directly, which has the same effect as the Data setter, so
            ' UpdateInstance saves this record.
            Me.userdata = userdata
            Me.UpdateInstance(True)
        End Sub
        ''' <summary>
        ''' 更新专辑总数
        ''' </summary>
        ''' <param name="name">用户名</param>
        Public Sub UpdateAlbumCountByUser(ByVal name As String)
            Dim userdata As UserData = Me.GetUserDateByUserName(name)
            userdata.AlbumCount += 1
            Me.userdata = userdata
            Me.UpdateInstance(True)
        End Sub
        ''' <summary>
        ''' 更新评论总数
        ''' </summary>
        ''' <param name="name">用户名</param>
        Public Sub UpdateCommentCountByUser(ByVal name As String)
            ' Empty names and the fixed anonymous-user name are skipped, so they never get a media
            ' row.
            If ZenvaNex.String.IsNullOrEmpty(name) Or name = "匿名用户" Then
                Return
            End If
            Dim userdata As UserData = Me.GetUserDateByUserName(name)
            userdata.CommentCount += 1
            Me.userdata = userdata
            Me.UpdateInstance(True)
        End Sub

    End Class
End Namespace
