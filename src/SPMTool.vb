Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The vault's cipher and tag hash. Encrypt gives one line of Base64 holding a random IV, the
''' AES text and an HMAC over both; the keys come from a SHA-256 of the key text and the salt.
''' Decrypt gives String.Empty and a message in sError for a wrong key or damaged text, and
''' String.Empty in sError on success. Nothing counts as "" for the text, the salt and the key.
''' </summary>
Friend Class SPMTool

    Private Const MAC_SIZE As Integer = 32

    Friend Shared Function Encrypt(ByVal sText As String, ByVal sSalt As String, ByVal sKey As String, ByRef sError As String) As String
        Try
            Dim bPlain As Byte() = Encoding.UTF8.GetBytes(If(sText, String.Empty))
            Using oAes As Aes = Aes.Create()
                oAes.Key = CipherKey(sSalt, sKey)
                oAes.GenerateIV()
                Dim bCipher As Byte() = oAes.CreateEncryptor().TransformFinalBlock(bPlain, 0, bPlain.Length)
                Dim bBody As Byte() = oAes.IV.Concat(bCipher).ToArray()
                sError = String.Empty
                Return Convert.ToBase64String(bBody.Concat(Mac(oAes.Key, bBody)).ToArray())
            End Using
        Catch ex As Exception
            sError = ex.Message
            Return String.Empty
        End Try
    End Function

    Friend Shared Function Decrypt(ByVal sText As String, ByVal sSalt As String, ByVal sKey As String, ByRef sError As String) As String
        Try
            Dim bAll As Byte() = Convert.FromBase64String(If(sText, String.Empty))
            If bAll.Length < 16 + MAC_SIZE Then Throw New CryptographicException("The text is too short.")
            Using oAes As Aes = Aes.Create()
                oAes.Key = CipherKey(sSalt, sKey)
                Dim bBody As Byte() = bAll.Take(bAll.Length - MAC_SIZE).ToArray()
                If Not Mac(oAes.Key, bBody).SequenceEqual(bAll.Skip(bBody.Length)) Then
                    Throw New CryptographicException("Wrong key or damaged text.")
                End If
                oAes.IV = bBody.Take(16).ToArray()
                Dim bPlain As Byte() = oAes.CreateDecryptor().TransformFinalBlock(bBody, 16, bBody.Length - 16)
                sError = String.Empty
                Return Encoding.UTF8.GetString(bPlain)
            End Using
        Catch ex As Exception
            sError = ex.Message
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' A fixed hex digest of the text, used for the tags of the vault file.
    ''' </summary>
    Friend Shared Function Hash(ByVal sText As String) As String
        Using oSha As SHA256 = SHA256.Create()
            Return BitConverter.ToString(oSha.ComputeHash(Encoding.UTF8.GetBytes(If(sText, String.Empty)))).Replace("-", "")
        End Using
    End Function

    Private Shared Function CipherKey(ByVal sSalt As String, ByVal sKey As String) As Byte()
        Using oSha As SHA256 = SHA256.Create()
            Return oSha.ComputeHash(Encoding.UTF8.GetBytes(If(sKey, String.Empty) & ChrW(0) & If(sSalt, String.Empty)))
        End Using
    End Function

    Private Shared Function Mac(ByVal bCipherKey As Byte(), ByVal bBody As Byte()) As Byte()
        Using oSha As SHA256 = SHA256.Create(), oHmac As New HMACSHA256(oSha.ComputeHash(bCipherKey))
            Return oHmac.ComputeHash(bBody)
        End Using
    End Function

End Class
