' Declares a template file record: name, a Boolean type, URL, size, description, creation and
' update times, and the path and file name of the template.
Namespace Template
    Public Interface ITemplate

#Region "Template 成员"

        ''' <summary>
        '''编号
        ''' </summary>
        Property ID() As Integer


        '名称
        Property Name() As String

        '类型
        Property Type() As Boolean

        'URL
        Property FileUrl() As String

        '大小
        Property FileSize() As Integer


        '描述
        Property Description() As String


        '创建时间
        Property CreateTime() As Date

        '修改时间
        Property UpdateTime() As Date

        '模板路径
        Property FilePath() As String

        '模板名称
        Property FileName() As String
#End Region

    End Interface


End Namespace
