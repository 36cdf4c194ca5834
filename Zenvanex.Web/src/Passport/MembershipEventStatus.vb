Namespace Passport

    ''' <summary>
    ''' 用户操作状态
    ''' </summary>
    Public Enum MembershipEventStatus As Integer
        ''' <summary>
        ''' 未设置
        ''' </summary>
        None = -1

        ''' <summary>
        ''' 成功
        ''' </summary>
        Success = 0

        '  Errors:

        ''' <summary>
        ''' 用户名无效
        ''' </summary>
        InvalidUserName = 2

        ''' <summary>
        ''' 密码无效
        ''' </summary>
        InvalidPassword = 3

        ''' <summary>
        ''' 密码提示问题无效
        ''' </summary>
        InvalidQuestion = 4

        ''' <summary>
        ''' 密码提示问题答案无效
        ''' </summary>
        InvalidAnswer = 5

        ''' <summary>
        ''' Email 无效
        ''' </summary>
        InvalidEmail = 6

        ''' <summary>
        ''' 指定的用户名已存在
        ''' </summary>
        DuplicateUserName = 7

        ''' <summary>
        ''' 指定的 Email 地址已存在
        ''' </summary>
        DuplicateEmail = 8

        ''' <summary>
        ''' 提供程序拒绝创建用户
        ''' </summary>
        UserRejected = 9

        ''' <summary>
        ''' 用户键无效
        ''' </summary>
        InvalidProviderUserKey = 10

        ''' <summary>
        ''' 指定的用户键已存在
        ''' </summary>
        DuplicateProviderUserKey = 11

        ''' <summary>
        ''' 提供程序返回错误
        ''' </summary>
        ProviderError = 12
        
        ''' <summary>
        ''' 用户未批准
        ''' </summary>
        UnApproved = 100

        ''' <summary>
        ''' 帐号已锁定
        ''' </summary>
        IsLockedOut = 101

        ''' <summary>
        ''' 验证码无效
        ''' </summary>
        InvalidValidateString = 255

        ''' <summary>
        ''' 用户名为空
        ''' </summary>
        NullUsername = 256

        ''' <summary>
        ''' 用户名与系统存在的不匹配
        ''' </summary>
        NotMatchUsername = 257

        ''' <summary>
        ''' 密码为空
        ''' </summary>
        NullPassword = 258

        ''' <summary>
        ''' 密码与系统存在的不匹配
        ''' </summary>
        NotMatchPassword = 259

        ''' <summary>
        ''' 密码提示问题为空
        ''' </summary>
        NullQuestion = 260

        ''' <summary>
        ''' 密码提示问题与系统存在的不匹配
        ''' </summary>
        NotMatchQuestion = 261

        ''' <summary>
        ''' 密码提示问题的答案为空
        ''' </summary>
        NullAnswer = 262

        ''' <summary>
        ''' 密码提示问题的答案与系统存在的不匹配
        ''' </summary>
        NotMatchAnswer = 263

        ''' <summary>
        ''' 验证码为空
        ''' </summary>
        NullValidateImage = 264

        ''' <summary>
        ''' 验证码错误
        ''' </summary>
        InvalidValidateImage = 265

        ''' <summary>
        ''' 邮箱为空
        ''' </summary>
        NullEmail = 267

        ''' <summary>
        ''' 邮箱已被占用
        ''' </summary>
        NotMatchEmail = 268

        ''' <summary>
        ''' 密码确认为空
        ''' </summary>
        NullRePassword = 269

        ''' <summary>
        ''' 验证密码不匹配
        ''' </summary>
        NotMatchRePassword = 270

        ''' <summary>
        ''' 密码设置不匹配
        ''' </summary>
        NotMatchAllPassword = 271

        ''' <summary>
        ''' 用户昵称为空
        ''' </summary>
        ''' <remarks></remarks>
        NullUserNick = 272

        ''' <summary>
        ''' 用户昵称不匹配
        ''' </summary>
        ''' <remarks></remarks>
        NotMatchUserNick = 273

        ''' <summary>
        ''' 用户昵称已存在
        ''' </summary>
        DuplicateUserNick = 274

        ''' <summary>
        ''' 用户昵称无效
        ''' </summary>
        InvalidUserNick = 275

        ''' <summary>
        ''' 用户名重设成功
        ''' </summary>
        SuccessUserName = 276

        ''' <summary>
        ''' 旧密码为空
        ''' </summary>
        NullOldPass = 277

        ''' <summary>
        ''' 旧密码不匹配
        ''' </summary>
        NotMatchOldPass = 278


    End Enum
End Namespace
