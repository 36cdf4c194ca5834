Namespace Controls

    ''' <summary>
    ''' 控件类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum WebControlType

        ''' <summary>
        ''' 按钮
        ''' </summary>
        ''' <remarks></remarks>
        button

        ''' <summary>
        ''' 多项选择框
        ''' </summary>
        ''' <remarks></remarks>
        checkbox

        ''' <summary>
        ''' 附件上传
        ''' </summary>
        ''' <remarks></remarks>
        file

        ''' <summary>
        ''' 隐藏
        ''' </summary>
        ''' <remarks></remarks>
        hidden

        ''' <summary>
        ''' 图片
        ''' </summary>
        ''' <remarks></remarks>
        image

        ''' <summary>
        ''' 密码
        ''' </summary>
        ''' <remarks></remarks>
        password

        ''' <summary>
        ''' 单项选择框
        ''' </summary>
        ''' <remarks></remarks>
        radio

        ''' <summary>
        ''' 重置按钮
        ''' </summary>
        ''' <remarks></remarks>
        reset

        ''' <summary>
        ''' 提交按钮
        ''' </summary>
        ''' <remarks></remarks>
        submit

        ''' <summary>
        ''' 文本
        ''' </summary>
        ''' <remarks></remarks>
        text

    End Enum

End Namespace
