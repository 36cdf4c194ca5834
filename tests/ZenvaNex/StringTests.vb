Imports ZenvaNex

Public Class StringTests
    ''' <summary>
    ''' Both values are passed as strings to Encrypt and Decrypt; the test only checks the round
    ''' trip.
    ''' </summary>
    Private Const Key As String = "3A7F19C2E05B6D4817AC92F35E0D6B7C24F8A19E63C0D75B"
    Private Const IV As String = "0011223344556677"

    <Fact>
    Public Sub EncryptDecryptRoundTrip()
        ' Mixing non-ASCII characters with symbols checks that the text encoding survives
        ' encryption and decryption.
        Dim secret = "密码 pass#1"
        Dim sealed = secret.Encrypt(Key, IV)
        Assert.NotEqual(secret, sealed)
        Assert.Equal(secret, sealed.Decrypt(Key, IV))
    End Sub

    <Fact>
    Public Sub HexToByteReadsPairsAndIgnoresOddTail()
        ' Each pair is read as hex regardless of case, so "0a" gives 10 and "Ff" gives 255. For
        ' "011" only "01" is read and the trailing "1" is dropped.
        Assert.Equal(New Byte() {10, 255}, "0aFf".HexToByte())
        Assert.Equal(New Byte() {1}, "011".HexToByte())
        Assert.Throws(Of FormatException)(Function() "zz".HexToByte())
    End Sub

    <Fact>
    Public Sub DirectoryStringEndsWithOneBackslash()
        ' A backslash is added only when the path does not already end with one.
        Assert.Equal("C:\a\", "C:\a".ToDirectoryString())
        Assert.Equal("C:\a\", "C:\a\".ToDirectoryString())
    End Sub
End Class

Public Class DateTests
    <Fact>
    Public Sub ToFixStringPadsEveryPart()
        ' Every part is zero-padded: month, day, hour, minute and second to two digits, and
        ' milliseconds to three, so 45 becomes 045.
        Assert.Equal("20240305070809045", ZenvaNex.Date.ToFixString(New DateTime(2024, 3, 5, 7, 8, 9, 45)))
    End Sub

    <Fact>
    Public Sub EmptyDateIsExactlyNineteenHundred()
        Assert.True(ZenvaNex.Date.IsEmpty(New DateTime(1900, 1, 1)))
        ' A value just one second later is already not empty.
        Assert.False(ZenvaNex.Date.IsEmpty(New DateTime(1900, 1, 1, 0, 0, 1)))
    End Sub
End Class

Public Class ObjectTests
    Public Class MixedXml
        <ZenvaNex.ComponentModel.Xml(True, ZenvaNex.ComponentModel.XmlPropertyType.Attribute)> Public Property Id As String = "7"
        <ZenvaNex.ComponentModel.Xml(True, ZenvaNex.ComponentModel.XmlPropertyType.Tag)> Public Property Name As String = "a&b"
    End Class

    <Fact>
    Public Sub ToXmlKeepsRootAttributesBesideChildElements()
        Dim xml = ZenvaNex.Object.ToXml(New MixedXml())
        Assert.StartsWith("<MixedXml Id=""7"">", xml)
        Assert.Contains("<Name>a&amp;b</Name>", xml)
    End Sub
End Class
