Namespace Site


    ''' <summary>
    ''' 网站数据库类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SiteDataType As Byte

        ''' <summary>
        ''' Sql Server 数据库
        ''' </summary>
        ''' <remarks></remarks>
        SqlServer
    End Enum

End Namespace
