''' <summary>
''' 扩展System.DateTime
''' </summary>
''' <remarks></remarks>
Public Module [Date]

    ''' <summary>
    ''' 将日期转换为固定长度字符串（年月日时分秒毫秒）
    ''' </summary>
    ''' <param name="self">日期类型</param>
    ''' <remarks></remarks>
    Public Function ToFixString(ByVal self As Date) As String
        ' The year is written as is, with no padding, while every later part is zero-padded by
        ' ToFixLengthString, so month 3 becomes "03" and millisecond 4 becomes "004"; a four-digit
        ' year therefore gives a 17-character string.
        Dim str As String = self.Year.ToString
        str &= ToFixLengthString(self.Month, 2)
        str &= ToFixLengthString(self.Day, 2)
        str &= ToFixLengthString(self.Hour, 2)
        str &= ToFixLengthString(self.Minute, 2)
        str &= ToFixLengthString(self.Second, 2)
        str &= ToFixLengthString(self.Millisecond, 3)
        Return str
    End Function

    ''' <summary>
    ''' 获取空日期（1900-01-01 00:00:00.000）
    ''' </summary>
    ''' <param name="self">日期类型</param>
    ''' <remarks></remarks>
    Public Function GetEmpty(ByVal self As Date) As Date
        ' The argument is ignored: the result is always the fixed value parsed from this literal.
        Return DateTime.Parse("1900-01-01 00:00:00.000")
    End Function

    ''' <summary>
    ''' 判断日期是否为空日期（1900-01-01 00:00:00.000）
    ''' </summary>
    ''' <param name="self">日期类型</param>
    ''' <remarks></remarks>
    Public Function IsEmpty(ByVal self As Date) As Boolean
        ' DateTime.Compare compares ticks only, so any difference in time of day or milliseconds
        ' makes this False, and the Kind of self is not taken into account.
        Return DateTime.Compare(self, DateTime.Parse("1900-01-01 00:00:00.000")) = 0
    End Function

End Module
