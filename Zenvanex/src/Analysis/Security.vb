Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web

Namespace Analysis
''' <summary>
''' Groups DES string helpers with a licence check that caches a DES-encrypted, pipe-separated
''' record (key|host|status...) in ~/App_Data/My.pfx; ActivationApp writes it, IsActivation reads
''' it, and ActivationApp_Auto replays the cached key.
''' </summary>
Public Class Security

    ''' <summary>
    ''' Key and IV come from the strings' ASCII bytes, so DES needs each to give exactly 8 bytes;
    ''' otherwise CreateEncryptor throws and the catch returns Nothing.
    ''' </summary>
    Public Shared Function Encode(ByVal data As String, ByVal KEY_64 As String, ByVal IV_64 As String) As String

        Try

            Dim byKey As Byte()
            Dim byIV As Byte()
            byKey = System.Text.Encoding.ASCII.GetBytes(KEY_64)
            byIV = System.Text.Encoding.ASCII.GetBytes(IV_64)

            Dim cryptoProvider As New DESCryptoServiceProvider()
            Dim length As Integer = cryptoProvider.KeySize

            Dim stream As New MemoryStream()
            Dim enStream As New CryptoStream(stream, cryptoProvider.CreateEncryptor(byKey, byIV), CryptoStreamMode.Write)
            Dim sWriter As New StreamWriter(enStream)
            sWriter.Write(data)
            sWriter.Flush()
            ' The writer's buffered characters must reach the crypto stream before FlushFinalBlock
            ' pads and writes the last block, or the ciphertext would be cut short.
            enStream.FlushFinalBlock()
            sWriter.Flush()

            ' GetBuffer can be longer than the data written, so only stream.Length bytes are
            ' Base64-encoded.
            Return Convert.ToBase64String(stream.GetBuffer(), 0, CInt(stream.Length))
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reverses Encode with the same key and IV; bad Base64, a wrong key or bad padding all give
    ''' Nothing instead of an exception.
    ''' </summary>
    Public Shared Function Decode(ByVal data As String, ByVal KEY_64 As String, ByVal IV_64 As String) As String
        Try

            Dim byKey As Byte()
            Dim byIV As Byte()
            byKey = System.Text.Encoding.ASCII.GetBytes(KEY_64)
            byIV = System.Text.Encoding.ASCII.GetBytes(IV_64)

            Dim byEnc As Byte()
            Try
                byEnc = Convert.FromBase64String(data)
            Catch ex As Exception
                Return Nothing
            End Try

            Dim cryptoProvider As New DESCryptoServiceProvider()
            Dim stream As New MemoryStream(byEnc)
            Dim deStream As New CryptoStream(stream, cryptoProvider.CreateDecryptor(byKey, byIV), CryptoStreamMode.Read)
            Dim sReader As New StreamReader(deStream)
            Return sReader.ReadToEnd()
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds a GET URL as URL?pairs with a 10-second timeout; there is no Try, so network and HTTP
    ''' errors reach the caller, and ActivationApp's catch absorbs them.
    ''' </summary>
    Public Shared Function QueryWebUrl(ByVal URL As String, ByVal Pars As Hashtable) As String
        Dim sr As HttpWebRequest = WebRequest.Create(Convert.ToString(URL) + "?" + ParsToString(Pars))
        sr.Method = "GET"
        sr.ContentType = "text/plain"
        sr.Credentials = CredentialCache.DefaultCredentials
        sr.Timeout = 10000
        Dim result As String
        Dim reader As New StreamReader(sr.GetResponse().GetResponseStream(), Encoding.UTF8)
        result = reader.ReadToEnd()
        reader.Close()
        Return result
    End Function

    Private Shared Function ParsToString(ByVal Pars As Hashtable) As String
        Dim builder As New StringBuilder()
        ' Hashtable order is not defined, so the pair order can vary; each key and value is UTF-8
        ' URL-encoded, and ToString on a Nothing value throws.
        For Each key As String In Pars.Keys
            If builder.Length > 0 Then
                builder.Append("&")
            End If
            builder.Append(HttpUtility.UrlEncode(key, Encoding.UTF8) & "=" & HttpUtility.UrlEncode(Pars(key).ToString, Encoding.UTF8))
        Next
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Sends the host, the key and a fixed version string, each encrypted, and on a non-empty reply
    ''' caches key|host|reply, then lets IsActivation judge the result.
    ''' </summary>
    Public Shared Function ActivationApp(ByVal key As String) As Boolean
        Dim strUrl As String = HttpContext.Current.Request.Url.Host
        Try

            Dim mHash As New Hashtable()
            mHash.Add("a", Encode(strUrl, "YOUR_KEY", "YOUR_KEY"))
            mHash.Add("b", Encode(key, "YOUR_KEY", "YOUR_KEY"))
            mHash.Add("c", Encode("5.1", "YOUR_KEY", "YOUR_KEY"))
            Dim result As String = QueryWebUrl("http://licensing.example/authorize/vpodapi.ashx", mHash)
            If result IsNot Nothing Then
                If result.Length > 0 Then
                    result = Decode(result, "YOUR_KEY", "YOUR_KEY")
                    ' The decrypted reply begins the third field, which IsActivation expects to
                    ' read "true"; if Decode gave Nothing, & treats it as empty and the check
                    ' fails.
                    result = key & "|" & strUrl & "|" & result

                    result = Encode(result, "YOUR_KEY", "YOUR_KEY")
                    ' The file is rewritten only when the new record differs from the cached one.
                    If Not result.Equals(ReadPfx) Then
                        WritePfx(result)
                    End If

                    Return IsActivation()
                End If
            End If
        Catch

        End Try

        ' Reached on an empty reply or any exception; storing status "false" makes IsActivation
        ' return False while keeping the key for ActivationApp_Auto.
        Try
            Dim str As String = Encode(key & "|" & strUrl & "|false|0.0.0.0", "YOUR_KEY", "YOUR_KEY")
            WritePfx(str)
        Catch

        End Try


        Return False
    End Function

    ''' <summary>
    ''' Takes the first field of the cached record as the key and reruns the online check; a missing
    ''' file or an unreadable record gives False.
    ''' </summary>
    Public Shared Function ActivationApp_Auto() As Boolean
        Try
            Dim result As String = ReadPfx()
            If result IsNot Nothing Then
                If result.Length > 0 Then
                    result = Decode(result, "YOUR_KEY", "YOUR_KEY")
                    Dim s() As String = result.Split("|")
                    ' Split returns at least one element, so this only fails through an exception,
                    ' such as Split on a Nothing result from Decode, which the catch turns into
                    ' False.
                    If s.Length >= 1 Then

                        Dim key As String = s(0)

                        Return ActivationApp(key)

                    End If
                End If
            End If
        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Offline check: True only if the third field is exactly "true" (case-sensitive) and the
    ''' second field equals the current request host, e.g. key|example.org|true on host example.org.
    ''' </summary>
    Public Shared Function IsActivation() As Boolean
        Try
            Dim result As String = ReadPfx()
            If result IsNot Nothing Then
                result = Decode(result, "YOUR_KEY", "YOUR_KEY")
                Dim s() As String = result.Split("|")
                If s.Length >= 3 Then
                    If s(2).Equals("true") Then
                        If s(1).Equals(HttpContext.Current.Request.Url.Host) Then
                            Return True
                        End If
                    End If
                End If
            End If
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Overwrites the file; with no HttpContext.Current, MapPath cannot run, the catch is hit and
    ''' the result is False.
    ''' </summary>
    Public Shared Function WritePfx(ByVal data As String) As Boolean
        Try
            File.WriteAllText(HttpContext.Current.Server.MapPath("~/App_Data/My.pfx"), data, System.Text.Encoding.UTF8)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A missing file, empty content or any read error all come back as Nothing.
    ''' </summary>
    Public Shared Function ReadPfx() As String
        Try
            Dim Temp As String = File.ReadAllText(HttpContext.Current.Server.MapPath("~/App_Data/My.pfx"), System.Text.Encoding.UTF8)
            If (Temp.Equals("")) Then
                Return Nothing
            Else
                Return Temp
            End If
        Catch
            Return Nothing
        End Try
    End Function


End Class
End Namespace
