Namespace Site
    ''' <summary>
    ''' Provider供应者
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IProvider

        ''' <summary>
        ''' 名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Name() As String

        ''' <summary>
        ''' 命名空间
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Assembly() As String

    End Interface
End Namespace
