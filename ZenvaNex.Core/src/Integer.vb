''' <summary>
''' 扩展System.Integer
''' </summary>
''' <remarks></remarks>
Public Module [Integer]

    ''' <summary>
    ''' 根据提供的整数和长度，转换为固定长度字符串
    ''' </summary>
    ''' <param name="self">整数类型</param>
    ''' <param name="length">固定长度</param>
    ''' <remarks></remarks>
    Public Function ToFixLengthString(ByVal self As Integer, ByVal length As Integer) As String
        '输出整数
        Dim str As String = self.ToString

        '如果长度不足，则补零
        If str.Length < length Then
            ' Prepends one zero per missing character; for example, 7 with length 2 gives "07".
            For i = 0 To length - str.Length - 1
                str = "0" + str
            Next
        End If
        ' A value already at or over length comes back unchanged; for example, 123 with length 2
        ' gives "123".
        Return str
    End Function

End Module
