' Maps one row of DT_Passport_Users to an object. Every property carries a DataAttribute position
' and a matching Updated call, so the DataBase base class can tell which columns changed since the
' last load or save. Positions run from 0, the primary key ID, to 27 for Birthday. The Columns
' value of 28 has to stay equal to that count. Users drives loading, saving and the flag changes
' made on these objects.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Namespace User

    ''' <summary>
    ''' 用户
    ''' </summary>
    Public Class User
        Inherits Zenvanex.DAL.DataBase
        Implements IUser
        ''' <summary>
        ''' 用户ID (pk_DT_Passport_Users)
        ''' </summary>
        <DataAttribute(0, DataType.PrimaryKey)> _
        <Edit(True, "用户ID", True, EditTagType.TextBox, False)> _
        Public Property ID() As Guid Implements [IUser].ID
            Get
                ' ID is the primary key at position 0. Every lookup in Users sets it first and
                ' then asks the base class to fill the rest.
                Return _ID
            End Get
            Set(ByVal value As Guid)
                _ID = value
                ' The argument passed to Updated must match the DataAttribute position above. If
                ' they differ, the base class would mark a different column as changed than the
                ' one that was set.
                Me.Updated(0)
            End Set
        End Property
        ''' <summary>
        ''' Every new User gets a fresh Guid when it is built, so a record to be inserted already
        ''' has a key. Users overwrites it with a parsed Guid before it selects an existing row.
        ''' </summary>
        Private _ID As Guid = Guid.NewGuid
        ''' <summary>
        '''  用户名
        ''' </summary>
        <DataAttribute(1, DataType.Normal)> _
        <Edit(True, "用户名", True, EditTagType.TextBox, False)> _
        Public Property UserName() As String Implements [IUser].UserName
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
                ' UserName is the lookup key that Users uses for name-based queries. It is a
                ' normal column, not the primary key, so the ID is resolved separately from the
                ' name.
                Me.Updated(1)
            End Set
        End Property
        Private _UserName As String
        ''' <summary>
        '''  昵称
        ''' </summary>
        <DataAttribute(2, DataType.Normal)> _
        <Edit(True, "昵称", True, EditTagType.TextBox, False)> _
        Public Property Nick() As String Implements [IUser].Nick
            Get
                Return _Nick
            End Get
            Set(ByVal value As String)
                _Nick = value
                Me.Updated(2)
            End Set
        End Property
        Private _Nick As String
        ''' <summary>
        '''  登录密码
        ''' </summary>
        <DataAttribute(3, DataType.Normal)> _
        <Edit(True, "登录密码", True, EditTagType.TextBox, False)> _
        Public Property Password() As String Implements [IUser].Password
            Get
                Return _Password
            End Get
            Set(ByVal value As String)
                _Password = value
                ' The setter stores the value exactly as assigned and marks position 3 as changed.
                ' This class applies no transformation.
                Me.Updated(3)
            End Set
        End Property
        Private _Password As String
        ''' <summary>
        '''  注册邮箱
        ''' </summary>
        <DataAttribute(4, DataType.Normal)> _
        <Edit(True, "注册邮箱", True, EditTagType.TextBox, False)> _
        Public Property Email() As String Implements [IUser].Email
            Get
                Return _Email
            End Get
            Set(ByVal value As String)
                _Email = value
                Me.Updated(4)
            End Set
        End Property
        Private _Email As String
        ''' <summary>
        '''  密保问题
        ''' </summary>
        <DataAttribute(5, DataType.Normal)> _
        <Edit(True, "密保问题", True, EditTagType.TextBox, False)> _
        Public Property PasswordQuestion() As String Implements [IUser].PasswordQuestion
            Get
                Return _PasswordQuestion
            End Get
            Set(ByVal value As String)
                _PasswordQuestion = value
                Me.Updated(5)
            End Set
        End Property
        Private _PasswordQuestion As String
        ''' <summary>
        '''  密保答案
        ''' </summary>
        <DataAttribute(6, DataType.Normal)> _
        <Edit(True, "密保答案", True, EditTagType.TextBox, False)> _
        Public Property PasswordAnswer() As String Implements [IUser].PasswordAnswer
            Get
                Return _PasswordAnswer
            End Get
            Set(ByVal value As String)
                _PasswordAnswer = value
                Me.Updated(6)
            End Set
        End Property
        Private _PasswordAnswer As String
        ''' <summary>
        '''  注册时间
        ''' </summary>
        <DataAttribute(7, DataType.Normal)> _
        <Edit(True, "注册时间", True, EditTagType.TextBox, False)> _
        Public Property CreationDate() As DateTime Implements [IUser].CreationDate
            Get
                Return _CreationDate
            End Get
            Set(ByVal value As DateTime)
                _CreationDate = value
                Me.Updated(7)
            End Set
        End Property
        ''' <summary>
        ''' Defaults to the local time at construction. A new user therefore carries a creation time
        ''' without the caller setting one, and Users.GetUserByTimeSpan filters on this column.
        ''' </summary>
        Private _CreationDate As DateTime = DateTime.Now
        ''' <summary>
        ''' 是否审核(0否，1是)
        ''' </summary>
        <DataAttribute(8, DataType.Normal)> _
        <Edit(True, "是否审核", True, EditTagType.TextBox, False)> _
        Public Property IsApproved() As Boolean Implements [IUser].IsApproved
            Get
                Return _IsApproved
            End Get
            Set(ByVal value As Boolean)
                ' Changed through Users.AuthentUser, which loads the row, sets this flag and saves
                ' it with UpdateInstance.
                _IsApproved = value
                Me.Updated(8)
            End Set
        End Property
        ''' <summary>
        ''' Defaults to False, so a new user is not approved until AuthentUser sets the flag.
        ''' </summary>
        Private _IsApproved As Boolean
        ''' <summary>
        ''' 是否被锁定(0否，1是)
        ''' </summary>
        <DataAttribute(9, DataType.Normal)> _
        <Edit(True, "是否被锁定", True, EditTagType.TextBox, False)> _
        Public Property IsLockedOut() As Boolean Implements [IUser].IsLockedOut
            Get
                Return _IsLockedOut
            End Get
            Set(ByVal value As Boolean)
                ' Set by Users.LockUser. Unlocking clears only this flag and leaves
                ' LastLockoutDate unchanged.
                _IsLockedOut = value
                Me.Updated(9)
            End Set
        End Property
        Private _IsLockedOut As Boolean
        ''' <summary>
        ''' 最后锁定时间
        ''' </summary>
        <DataAttribute(10, DataType.Normal)> _
        <Edit(True, "最后锁定时间", True, EditTagType.TextBox, False)> _
        Public Property LastLockoutDate() As DateTime Implements [IUser].LastLockoutDate
            Get
                Return _LastLockoutDate
            End Get
            Set(ByVal value As DateTime)
                _LastLockoutDate = value
                Me.Updated(10)
            End Set
        End Property
        ''' <summary>
        ''' Starts at DateTime.MinValue and is only written when a user is locked, so a user who was
        ''' never locked keeps that minimum value.
        ''' </summary>
        Private _LastLockoutDate As DateTime
        ''' <summary>
        ''' 最后登录时间
        ''' </summary>
        <DataAttribute(11, DataType.Normal)> _
        <Edit(True, "最后登录时间", True, EditTagType.TextBox, False)> _
        Public Property LastLoginDate() As DateTime Implements [IUser].LastLoginDate
            Get
                Return _LastLoginDate
            End Get
            Set(ByVal value As DateTime)
                ' Users.Login stamps this with the current local time before it saves.
                _LastLoginDate = value
                Me.Updated(11)
            End Set
        End Property
        Private _LastLoginDate As DateTime
        ''' <summary>
        ''' 最后修改密码日期
        ''' </summary>
        <DataAttribute(12, DataType.Normal)> _
        <Edit(True, "最后修改密码日期", True, EditTagType.TextBox, False)> _
        Public Property LastPasswordChangedDate() As DateTime Implements [IUser].LastPasswordChangedDate
            Get
                Return _LastPasswordChangedDate
            End Get
            Set(ByVal value As DateTime)
                _LastPasswordChangedDate = value
                Me.Updated(12)
            End Set
        End Property
        ''' <summary>
        ''' Like CreationDate, this defaults to the construction time, so a new user appears to have
        ''' just set a password.
        ''' </summary>
        Private _LastPasswordChangedDate As DateTime = DateTime.Now
        ''' <summary>
        ''' 密码失效次数
        ''' </summary>
        <DataAttribute(13, DataType.Normal)> _
        <Edit(True, "密码失效次数", True, EditTagType.TextBox, False)> _
        Public Property FailedPasswordAttemptCount() As Int32 Implements [IUser].FailedPasswordAttemptCount
            Get
                Return _FailedPasswordAttemptCount
            End Get
            Set(ByVal value As Int32)
                _FailedPasswordAttemptCount = value
                Me.Updated(13)
            End Set
        End Property
        ''' <summary>
        ''' Starts at 0 and is only changed through its setter. No code in this class increments it.
        ''' </summary>
        Private _FailedPasswordAttemptCount As Integer
        ''' <summary>
        ''' 密码失效时间
        ''' </summary>
        <DataAttribute(14, DataType.Normal)> _
        <Edit(True, "密码失效时间", True, EditTagType.TextBox, False)> _
        Public Property FailedPasswordAttemptWindowStart() As DateTime Implements [IUser].FailedPasswordAttemptWindowStart
            Get
                Return _FailedPasswordAttemptWindowStart
            End Get
            Set(ByVal value As DateTime)
                _FailedPasswordAttemptWindowStart = value
                Me.Updated(14)
            End Set
        End Property
        ''' <summary>
        ''' Also defaults to the construction time rather than to a minimum value.
        ''' </summary>
        Private _FailedPasswordAttemptWindowStart As DateTime = DateTime.Now
        ''' <summary>
        ''' 总访问数
        ''' </summary>
        <DataAttribute(15, DataType.Normal)> _
        <Edit(True, "总访问数", True, EditTagType.TextBox, False)> _
        Public Property TotalView() As Int32 Implements [IUser].TotalView
            Get
                Return _TotalView
            End Get
            Set(ByVal value As Int32)
                _TotalView = value
                Me.Updated(15)
            End Set
        End Property
        ''' <summary>
        ''' Starts at 0 for new users.
        ''' </summary>
        Private _TotalView As Int32
        ''' <summary>
        ''' 头像地址
        ''' </summary>
        <DataAttribute(16, DataType.Normal)> _
        <Edit(True, "头像地址", True, EditTagType.TextBox, False)> _
        Public Property ImageUrl() As String Implements [IUser].ImageUrl
            Get
                Return _ImageUrl
            End Get
            Set(ByVal value As String)
                _ImageUrl = value
                Me.Updated(16)
            End Set
        End Property
        ''' <summary>
        ''' May be empty. Users.GetUserImgPathByUserName then substitutes a default avatar path.
        ''' </summary>
        Private _ImageUrl As String
        ''' <summary>
        ''' 总分数
        ''' </summary>
        <DataAttribute(17, DataType.Normal)> _
        <Edit(True, "总分数", True, EditTagType.TextBox, False)> _
        Public Property Point() As Int32 Implements [IUser].Point
            Get
                Return _Point
            End Get
            Set(ByVal value As Int32)
                ' Users.UpdatePointByUserName adds a signed delta to this value, so a negative
                ' delta lowers the total. For example, 120 plus -20 gives 100.
                _Point = value
                Me.Updated(17)
            End Set
        End Property
        Private _Point As Int32
        ''' <summary>
        ''' 是否Vip会员
        ''' </summary>
        <DataAttribute(18, DataType.Normal)> _
        <Edit(True, "是否Vip会员", True, EditTagType.TextBox, False)> _
        Public Property IsVipMember() As Boolean Implements [IUser].IsVipMember
            Get
                Return _IsVipMember
            End Get
            Set(ByVal value As Boolean)
                _IsVipMember = value
                Me.Updated(18)
            End Set
        End Property
        Private _IsVipMember As Boolean
        ''' <summary>
        ''' 是否Vip用户
        ''' </summary>
        <DataAttribute(19, DataType.Normal)> _
        <Edit(True, "是否Vip用户", True, EditTagType.TextBox, False)> _
        Public Property IsVipUser() As Boolean Implements [IUser].IsVipUser
            Get
                Return _IsVipUser
            End Get
            Set(ByVal value As Boolean)
                _IsVipUser = value
                Me.Updated(19)
            End Set
        End Property

        ''' <summary>
        ''' Set separately from IsVipMember at position 18. The two flags are independent columns.
        ''' </summary>
        Private _IsVipUser As Boolean

        ''' <summary>
        ''' 城市
        ''' </summary>
        <DataAttribute(20, DataType.Normal)> _
        <Edit(True, "城市", True, EditTagType.TextBox, False)> _
        Public Property City() As String Implements [IUser].City
            Get
                Return _City
            End Get
            Set(ByVal value As String)
                _City = value
                Me.Updated(20)
            End Set
        End Property
        Private _City As String
        ''' <summary>
        ''' 省份
        ''' </summary>
        <DataAttribute(21, DataType.Normal)> _
        <Edit(True, "省份", True, EditTagType.TextBox, False)> _
        Public Property Province() As String Implements [IUser].Province
            Get
                Return _Province
            End Get
            Set(ByVal value As String)
                _Province = value
                Me.Updated(21)
            End Set
        End Property
        Private _Province As String
        ''' <summary>
        ''' 真实姓名
        ''' </summary>
        <DataAttribute(22, DataType.Normal)> _
        <Edit(True, "真实姓名", True, EditTagType.TextBox, False)> _
        Public Property RealName() As String Implements [IUser].RealName
            Get
                Return _RealName
            End Get
            Set(ByVal value As String)
                _RealName = value
                Me.Updated(22)
            End Set
        End Property
        Private _RealName As String
        ''' <summary>
        ''' 性别
        ''' </summary>
        <DataAttribute(23, DataType.Normal)> _
        <Edit(True, "性别", True, EditTagType.TextBox, False)> _
        Public Property Gender() As Int32 Implements [IUser].Gender
            Get
                Return _Gender
            End Get
            Set(ByVal value As Int32)
                _Gender = value
                Me.Updated(23)
            End Set
        End Property
        ''' <summary>
        ''' Stored as a plain Int32. No mapping of its values is defined here.
        ''' </summary>
        Private _Gender As Int32
        ''' <summary>
        ''' 即时通讯类型
        ''' </summary>
        <DataAttribute(24, DataType.Normal)> _
        <Edit(True, "即时通讯类型", True, EditTagType.TextBox, False)> _
        Public Property IMType() As Int32 Implements [IUser].IMType
            Get
                Return _IMType
            End Get
            Set(ByVal value As Int32)
                _IMType = value
                Me.Updated(24)
            End Set
        End Property
        ''' <summary>
        ''' A plain Int32 like Gender. It is kept alongside the IM string at position 25.
        ''' </summary>
        Private _IMType As Int32
        ''' <summary>
        ''' 通讯工具号码
        ''' </summary>
        <DataAttribute(25, DataType.Normal)> _
        <Edit(True, "通讯工具号码", True, EditTagType.TextBox, False)> _
        Public Property IM() As String Implements [IUser].IM
            Get
                Return _IM
            End Get
            Set(ByVal value As String)
                _IM = value
                Me.Updated(25)
            End Set
        End Property
        Private _IM As String
        ''' <summary>
        ''' 电话号码
        ''' </summary>
        <DataAttribute(26, DataType.Normal)> _
        <Edit(True, "电话号码", True, EditTagType.TextBox, False)> _
        Public Property TEL() As String Implements [IUser].TEL
            Get
                Return _TEL
            End Get
            Set(ByVal value As String)
                _TEL = value
                Me.Updated(26)
            End Set
        End Property
        Private _TEL As String
        ''' <summary>
        ''' 出生日期
        ''' </summary>
        <DataAttribute(27, DataType.Normal)> _
        <Edit(True, "出生日期", True, EditTagType.TextBox, False)> _
        Public Property Birthday() As DateTime Implements [IUser].Birthday
            Get
                Return _Birthday
            End Get
            Set(ByVal value As DateTime)
                _Birthday = value
                Me.Updated(27)
            End Set
        End Property
        ''' <summary>
        ''' Defaults to the construction time, like the other dates with an initializer.
        ''' </summary>
        Private _Birthday As DateTime = DateTime.Now
        ''' <summary>
        ''' Must equal the number of DataAttribute positions, here 0 through 27, which is 28. A new
        ''' mapped property needs the next position, its own Updated index, and this value raised by
        ''' one.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 28
            End Get
        End Property
        ''' <summary>
        ''' The table that the base class reads and writes for this record.
        ''' </summary>
        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_Passport_Users"
            End Get
        End Property
    End Class
End Namespace
