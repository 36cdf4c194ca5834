' Adds String extensions for paths, formatting, casing, regex matching, random suffixes and
' TripleDES text encryption. Encrypt and Decrypt work as a pair: both turn their hex key and IV
' strings into bytes through HexToByte. Decrypt reverses Encrypt's path from UTF-8 plaintext to
' Base64 ciphertext, so both must get the same key and IV. The remaining members are independent
' one-call wrappers.
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Text.RegularExpressions

Public Module [String]
    ''' <summary>
    ''' 将目录添加到末尾
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToDirectoryString(ByVal self As String) As String
        ' Only a backslash counts, so a path ending in "/" still gets "\" appended.
        If Not self.EndsWith("\") Then
            Return self & "\"
        Else
            Return self
        End If
    End Function

    ''' <summary>
    ''' 判断是否为空串
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsNullOrEmpty(ByVal self As String) As Boolean
        Return String.IsNullOrEmpty(self)
    End Function

    ''' <summary>
    ''' 将指定的值格式化到指定的占位符
    ''' </summary>
    ''' <param name="args">指定的值</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Format(ByVal self As String, ByVal args() As Object) As String
        ' The array overload spreads its elements over {0}, {1} and so on; the single-object
        ' overload below fills only {0}.
        Return String.Format(self, args)
    End Function
    ''' <summary>
    ''' 将指定的值格式化到指定的占位符
    ''' </summary>
    ''' <param name="args">指定的值</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Format(ByVal self As String, ByVal args As Object) As String
        Return String.Format(self, args)
    End Function

    ''' <summary>
    ''' 将第一个单词的首字母大写，其余字母小写，其他单词的首字母小写
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToFirstUpper(ByVal self As String) As String
        Dim theName As String = ""
        ' Every character after the first is lowercased, so "hELLO wORLD" becomes "Hello world";
        ' an empty string returns empty.
        For I As Integer = 0 To self.Length - 1
            If I = 0 Then
                theName += Char.ToUpper(self.Chars(I))
            Else
                theName += Char.ToLower(self.Chars(I))
            End If
        Next
        Return theName
    End Function
    ''' <summary>
    ''' 加密
    ''' </summary>
    ''' <param name="key">密钥</param>
    ''' <param name="iv">向量</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Encrypt(ByVal self As String, ByVal key As String, ByVal iv As String) As String
        Using des As TripleDES = TripleDES.Create()
            Using ms As MemoryStream = New MemoryStream()
                ' TripleDES needs a 16- or 24-byte key and an 8-byte IV, which means 32 or 48 hex
                ' characters for the key and 16 for the IV; other sizes throw here.
                Using transform As ICryptoTransform = des.CreateEncryptor(HexToByte(key), HexToByte(iv))
                    Using cs As CryptoStream = New CryptoStream(ms, transform, CryptoStreamMode.Write)
                        Dim buff() As Byte = Encoding.UTF8.GetBytes(self)
                        cs.Write(buff, 0, buff.Length)
                        ' Writes the padded last block into ms before ToArray reads it.
                        cs.FlushFinalBlock()
                    End Using
                End Using
                ' ToArray still works after the CryptoStream has closed ms on disposal.
                Return Convert.ToBase64String(ms.ToArray())
            End Using
        End Using

    End Function
    ''' <summary>
    ''' 解密
    ''' </summary>
    ''' <param name="key">密钥</param>
    ''' <param name="iv">向量</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Decrypt(ByVal self As String, ByVal key As String, ByVal iv As String) As String
        Using des As TripleDES = TripleDES.Create()
            Using ms As MemoryStream = New MemoryStream()
                Using transform As ICryptoTransform = des.CreateDecryptor(HexToByte(key), HexToByte(iv))
                    Using cs As CryptoStream = New CryptoStream(ms, transform, CryptoStreamMode.Write)
                        ' The input must be Base64 text as Encrypt returns it. Invalid Base64
                        ' throws FormatException, and a wrong key or IV usually fails with
                        ' CryptographicException at FlushFinalBlock.
                        Dim buff() As Byte = Convert.FromBase64String(self)
                        cs.Write(buff, 0, buff.Length)
                        cs.FlushFinalBlock()
                    End Using
                End Using
                Return Encoding.UTF8.GetString(ms.ToArray())
            End Using
        End Using

    End Function
    ''' <summary>
    ''' 将16进制的字符串转换为byte数组
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function HexToByte(ByVal self As String) As Byte()
        ' Two hex characters make each byte: "0A1F" gives {10, 31}, an odd trailing character is
        ' dropped, and an empty string gives an empty array.
        Dim buff(self.Length \ 2 - 1) As Byte
        For I As Integer = 0 To buff.Length - 1
            buff(I) = Convert.ToByte(self.Substring(I * 2, 2), 16)
        Next
        Return buff
    End Function
    ''' <summary>
    ''' 使用指定的正则表达式来匹配第一个值
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function MatchValue(ByVal self As String, ByVal patten As String) As String
        ' Returns only the first match, or an empty string when the pattern doesn't match.
        Dim value As String = Regex.Match(self, patten).Value
        Return value
    End Function
    ''' <summary>
    ''' 这个产生一个区间随机数，
    ''' </summary>
    ''' <param name="upperBound">随机数上限</param>
    ''' <param name="lowerBound">随机数下限</param>
    ''' <result>rndString</result>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToRndString(ByVal self As String, ByVal lowerBound As Integer, ByVal upperBound As Integer) As String
        Dim rndString As String = self
        Dim intValue As Integer
        ' Reseeds Rnd from the system timer on each call.
        Randomize()
        ' Rnd() lies in [0, 1), so the value spans lowerBound to upperBound inclusive: bounds 1
        ' and 6 give Int(6 * Rnd() + 1), a value from 1 through 6.
        intValue = CInt(Int((upperBound - lowerBound + 1) * Rnd() + lowerBound))
        ' The number is appended to self, so "id" with bounds 1 and 6 may give "id4".
        rndString = rndString & intValue.ToString
        Return rndString
    End Function
End Module
