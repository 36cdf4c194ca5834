''' <summary>
''' Adds String-array extensions for joining, joining a slice and finding an index, each forwarding
''' to String.Join or System.Array.IndexOf. The slice overload copies self(start) through
''' self(length) inclusive into an array that grows by one element per step, then joins that copy.
''' For example, start 1 and length 3 on {"a","b","c","d"} with separator "," gives "b,c,d". IndexOf
''' gives -1 when no element equals value.
''' </summary>
Public Module Array
    ''' <summary>
    ''' 将数组按指定的分隔符拼接成一个字符串
    ''' </summary>
    ''' <param name="self">数组</param>
    ''' <param name="separator">分隔符</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Join(ByVal self As String(), ByVal separator As String) As String
        Return String.Join(separator, self)
    End Function
    ''' <summary>
    ''' 取数组的指定范围按指定的分隔符拼接成一个字符串
    ''' </summary>
    ''' <param name="self">数组</param>
    ''' <param name="separator">分隔符</param>
    ''' <param name="start">起始位置</param>
    ''' <param name="length">截取长度</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Join(ByVal self As String(), ByVal separator As String, ByVal start As Integer, ByVal length As Integer) As String
        Dim strArr As String() = {}
        Dim index As Integer
        For i As Integer = start To length
            index = strArr.Length
            ReDim Preserve strArr(index)
            strArr(index) = self(i)
        Next
        Return Join(strArr, separator)
    End Function
    ''' <summary>
    ''' 查找值在数组中的位置，找不到返回 -1
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IndexOf(ByVal self As String(), ByVal value As String) As Integer
        Return System.Array.IndexOf(self, value)
    End Function
End Module
