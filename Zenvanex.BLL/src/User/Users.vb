' Handles user lookups and updates on DT_Passport_Users through InstancesBase. Most methods either
' put a User into Data and call a base select or update, or build a where list for a scalar, count
' or paged query. Several methods first find a user's Guid by name and then select the full row.
' An empty ID string means no match. Changes are saved with UpdateInstance(True) after the User
' setters have marked the changed columns.
Imports Zenvanex.DAL
Namespace User
    ''' <summary>
    ''' 用户
    ''' </summary>
    Public Class Users
        Inherits Zenvanex.DAL.InstancesBase
        Private user As User
        ''' <summary>
        ''' Sends log entries for user changes to the shared Log provider.
        ''' </summary>
        Public Overrides Sub WriteLog(ByVal idate As Zenvanex.DAL.IData, ByVal type As LogType, Optional ByVal where As String = "")

            Zenvanex.BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub

        Public Overrides Property Data() As Zenvanex.DAL.IData
            Get
                ' Created lazily, so the base class always has a User to work with.
                If user Is Nothing Then
                    user = New User
                End If
                Return user
            End Get
            Set(ByVal value As Zenvanex.DAL.IData)
                user = value
            End Set
        End Property
        ''' <summary>
        ''' 根据用户名返回用户信息
        ''' </summary>
        ''' <param name="userName">用户名</param>
        ''' <returns>自定义用户对象</returns>
        Public Function GetUserByName(ByVal userName As String) As IUser

            ' Takes two round trips: a scalar query resolves the name to an ID, then
            ' SelectSingleInstance fills the rest of the same object. Nothing is returned if
            ' either step misses.
            Dim user As New User

            Dim userID As String = Me.GetUserIDByUserName(userName)

            If userID = "" Then

                Return Nothing

            Else

                ' The stored ID string must be a valid Guid. New Guid throws a FormatException for
                ' any other format.
                user.ID = New Guid(userID)

            End If

            Me.Data = user
            If Me.SelectSingleInstance Then

                Return user

            Else

                Return Nothing

            End If


        End Function
        ''' <summary>
        ''' 更新用户登录时间
        ''' </summary>
        ''' <param name="user">用户类</param>
        Public Function Login(ByRef user As IUser) As Boolean

            ' Assigning through the setter marks LastLoginDate as changed before the update. The
            ' ByRef parameter leaves the caller holding the stamped object.
            user.LastLoginDate = DateTime.Now

            Me.Data = user

            Return Me.UpdateInstance(True)

        End Function
        ''' <summary>
        ''' 授权用户
        ''' </summary>
        ''' <param name="userID">用户ID</param>
        ''' <param name="auth">是否授权</param>
        Public Function AuthentUser(ByVal userID As String, Optional ByVal auth As Boolean = True) As Boolean

            Dim user As User = Provider.NewUser

            user.ID = New Guid(userID)

            ' Loads through sqlOp directly rather than SelectSingleInstance. False is returned
            ' without an update when no row has this ID.
            If Me.sqlOp.SelectSingle(user) Then

                user.IsApproved = auth

                Me.Data = user

                Return Me.UpdateInstance(True)

            Else

                Return False

            End If

        End Function
        ''' <summary>
        ''' 锁定用户
        ''' </summary>
        ''' <param name="userID">用户ID</param>
        ''' <param name="lock">是否启用</param>
        Public Function LockUser(ByVal userID As String, Optional ByVal lock As Boolean = True) As Boolean

            Dim user As User = Provider.NewUser

            user.ID = New Guid(userID)

            If Me.sqlOp.SelectSingle(user) Then

                user.IsLockedOut = lock

                ' Only locking stamps a date, so unlocking keeps the last lockout time.
                If lock Then user.LastLockoutDate = DateTime.Now

                Me.Data = user

                Return Me.UpdateInstance(True)

            Else

                Return False

            End If

        End Function
        ''' <summary>
        ''' 根据用户名获取用户ID
        ''' </summary>
        ''' <param name="userName">用户名</param>
        Public Function GetUserIDByUserName(ByVal userName As String) As String

            Dim arrWhere As New System.Collections.ArrayList

            Dim whereParam As New SqlWhereParam("UserName", userName, SqlWhereType.Equals, LogicType.None)


            arrWhere.Add(whereParam)

            ' The caller gets the ID as a string. Callers in this class treat an empty string as
            ' no such user.
            Return Me.ScalarFieldValue(arrWhere, "ID", "").ToString


        End Function
        ''' <summary>
        ''' 获取某段时间的用户
        ''' </summary>
        Public Function GetUserByTimeSpan(ByVal _StartDate As Date, ByVal _EndDate As Date) As DataTable

            Dim dt As New DataTable

            dt = New DataTable

            Dim arrwhere As New System.Collections.ArrayList

            ' Both bounds are inclusive. Rows created exactly at _StartDate or at _EndDate are
            ' included.
            Dim whereparam As New SqlWhereParam("CreationDate", _StartDate, SqlWhereType.GreaterOrEquals, LogicType.None)

            arrwhere.Add(whereparam)

            whereparam = New SqlWhereParam("CreationDate", _EndDate, SqlWhereType.LessOrEquals, LogicType.And)

            arrwhere.Add(whereparam)

            dt = Me.SelectsInstance(arrwhere, "")

            Return dt

        End Function
        ''' <summary>
        ''' 根据用户名UserName,修改分值
        ''' </summary>
        ''' <param name="userName">用户名</param>
        ''' <param name="point">分值</param>
        Public Sub UpdatePointByUserName(ByVal userName As String, ByVal point As Integer)
            Dim user As User = Me.GetUserByName(userName)
            ' point is added as a signed delta and the whole record is then saved.
            user.Point += point
            Me.Data = user
            UpdateInstance(True)
        End Sub
        ''' <summary>
        ''' 根据用户名UserName,获取用户头像图片地址
        ''' </summary>
        ''' <param name="UserName">用户名</param>
        ''' <returns>用户头像地址</returns>
        Public Function GetUserImgPathByUserName(ByVal UserName As String) As String
            Dim imgPath As String

            Dim arrwhere As New System.Collections.ArrayList

            Dim whereparam As New SqlWhereParam("UserName", UserName, SqlWhereType.Equals, LogicType.None)

            arrwhere.Add(whereparam)
            imgPath = Me.ScalarFieldValue(arrwhere, "ImageUrl", "").ToString
            If imgPath = "" Then
                ' Used when the user has no stored image or no such user exists, so callers always
                ' get a path.
                imgPath = "/html/Skins/default/images/avatar.gif"
            End If
            Return imgPath
        End Function
        ''' <summary>
        ''' 判断是否存在指定用户名的用户
        ''' </summary>
        ''' <param name="UserName">用户名</param>
        ''' <returns>是或否</returns>
        Public Function ExsitUserByName(ByVal UserName As String) As Boolean
            ' IIf returns an Object, which is converted to the Boolean result: True when an ID was
            ' found.
            Return IIf(GetUserIDByUserName(UserName) = "", False, True)
        End Function
        ''' <summary>
        ''' 搜索用户
        ''' </summary>
        ''' <param name="search">关键字</param>
        ''' <param name="pageindex">页码</param>
        ''' <param name="pageSize">每页大小</param>
        ''' <param name="pageCount">总页数</param>
        ''' <param name="resultCount">结果总数</param>
        Public Function GetSearchUsers(ByVal search As String, Optional ByVal pageindex As Integer = 1, Optional ByVal pageSize As Integer = 10, Optional ByRef pageCount As Integer = 1, Optional ByRef resultCount As Integer = 0) As DataTable
            If search = "" Then

                ' With no search text, every user is paged and resultCount is left as it was
                ' passed in.
                Return Me.GetPageInstance(pageindex, pageSize, pageCount, "")

            Else

                Dim arrwhere As New System.Collections.ArrayList

                ' Matches users whose UserName or Nick contains the search text. resultCount is
                ' taken from the same where list, so it agrees with the filtered pages.
                arrwhere.Add(New SqlWhereParam("UserName", search, SqlWhereType.Contains, LogicType.None))

                arrwhere.Add(New SqlWhereParam("Nick", search, SqlWhereType.Contains, LogicType.Or))

                resultCount = Me.GetCount(arrwhere)

                Return Me.GetPageInstanceByWhereList(pageindex, pageSize, pageCount, arrwhere, "")

            End If

        End Function
        ''' <summary>
        ''' 根据UserName，Email,验证是否是当前用户，是则返回当前实例
        ''' </summary>
        ''' <returns>用户实例</returns>
        Function GetUserByEmail(ByVal username As String, ByVal email As String, ByRef msg As String) As IUser
            Dim arrWhere As New System.Collections.ArrayList


            arrWhere.Add(New SqlWhereParam("UserName", username, SqlWhereType.Equals, LogicType.And))

            arrWhere.Add(New SqlWhereParam("Email", email, SqlWhereType.Equals, LogicType.And))

            ' A row is found only when both UserName and Email match. msg is not assigned here.
            Dim userID As String = Me.ScalarFieldValue(arrWhere, "ID").ToString
            If Not String.IsNullOrEmpty(userID) Then

                Dim user As User = Provider.NewUser

                user.ID = New Guid(userID)

                Me.Data = user

                If Me.SelectSingleInstance Then
                    If Not Me.Data Is Nothing Then
                        Return Me.Data
                    End If
                End If

            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' 是否存在相同邮箱
        ''' </summary>
        Function IsExsitEmail(ByVal mail As String, ByVal userName As String, Optional ByVal isRegister As Boolean = True) As Boolean
            Dim arrWhere As New System.Collections.ArrayList


            arrWhere.Add(New SqlWhereParam("Email", mail, SqlWhereType.Equals, LogicType.None))
            ' When registering, any existing row with this email counts. When editing, rows
            ' belonging to userName are excluded. For example, a user who keeps their own email
            ' gets False.
            If Not isRegister Then
                arrWhere.Add(New SqlWhereParam("UserName", userName, SqlWhereType.NotEquals, LogicType.And))
            End If

            Return Me.GetCount(arrWhere) > 0
        End Function
        ''' <summary>
        ''' 是否存在相同昵称
        ''' </summary>
        Function IsExsitNick(ByVal nick As String, ByVal userName As String, Optional ByVal isRegister As Boolean = True) As Boolean
            Dim arrWhere As New System.Collections.ArrayList


            ' Follows the same rule as IsExsitEmail: a registration checks all rows, an edit
            ' ignores the user's own row.
            arrWhere.Add(New SqlWhereParam("nick", nick, SqlWhereType.Equals, LogicType.None))
            If Not isRegister Then
                arrWhere.Add(New SqlWhereParam("UserName", userName, SqlWhereType.NotEquals, LogicType.And))
            End If

            Return Me.GetCount(arrWhere) > 0
        End Function
    End Class
End Namespace
