Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' AES encryption library for vb.net
''' 
''' </summary>
''' <remarks></remarks>
Namespace Security

Public NotInheritable Class AESEncryption
    ''' <summary>
    ''' Encrypts a string using the supplied key. Returns the encrypted result
    ''' as a base 64 string, as well as taking a base64 string as the input to decrypt
    ''' </summary>
    ''' <param name="input">The text to encrypt</param>
    ''' <param name="password">A password used to generate a key for encryption</param>
    ''' <remarks></remarks>
    Public Shared Function EncryptText(ByVal input As String, _
                        ByVal password As String) As String


        '' Get the bytes of the string
        Dim bytesToBeEncrypted() As Byte = Encoding.UTF8.GetBytes(input)

        Dim passwordBytes() As Byte = Encoding.UTF8.GetBytes(password)

        '' Hash the password with SHA256 - converts to key
        Dim passwordHash() As Byte = SHA256.Create().ComputeHash(passwordBytes)

        Dim bytesEncrypted() As Byte = AES_Encrypt(bytesToBeEncrypted, passwordHash)

        Return Convert.ToBase64String(bytesEncrypted)
    End Function

    Public Shared Function DecryptText(ByVal input As String, _
                           ByVal password As String) As String

        '' Get the bytes of the string

        Dim bytesToBeDecrypted() As Byte = Convert.FromBase64String(input)

        Dim passwordBytes() As Byte = Encoding.UTF8.GetBytes(password)

        '' Hash the password with SHA256 - converts to key
        Dim passwordHash() As Byte = SHA256.Create().ComputeHash(passwordBytes)

        Dim bytesDecrypted() As Byte = AES_Decrypt(bytesToBeDecrypted, passwordHash)

        Return Encoding.UTF8.GetString(bytesDecrypted)
    End Function


    Public Shared Function AES_Decrypt(ByVal bytesToBeDecrypted() As Byte, _
                                       ByVal passwordBytes() As Byte) As Byte()

        Dim decryptedBytes() As Byte = Nothing


        '' Set your salt here, change it to meet your flavor:
        '' The salt bytes must be at least 8 bytes.
        Dim saltBytes() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}

        Using ms As New MemoryStream()
            Using AES As New RijndaelManaged()

                AES.KeySize = 256
                AES.BlockSize = 128

                Dim key As New Rfc2898DeriveBytes(passwordBytes, saltBytes, 1000)
                AES.Key = key.GetBytes(CInt(AES.KeySize / 8))
                AES.IV = key.GetBytes(CInt(AES.BlockSize / 8))

                AES.Mode = CipherMode.CBC

                Using cs As New CryptoStream(ms, AES.CreateDecryptor(), CryptoStreamMode.Write)

                    cs.Write(bytesToBeDecrypted, 0, bytesToBeDecrypted.Length)
                    cs.Close()
                End Using
                decryptedBytes = ms.ToArray()
            End Using
        End Using

        Return decryptedBytes
    End Function

    Private Shared Function AES_Encrypt(ByVal bytesToBeEncrypted() As Byte, ByVal passwordBytes() As Byte) As Byte()

        Dim encryptedBytes() As Byte = Nothing


        '' Set your salt here, change it to meet your flavor:
        '' The salt bytes must be at least 8 bytes.
        Dim saltBytes() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}

        Using ms As New MemoryStream()
            Using AES As New RijndaelManaged()

                AES.KeySize = 256
                AES.BlockSize = 128

                Dim key As New Rfc2898DeriveBytes(passwordBytes, saltBytes, 1000)
                AES.Key = key.GetBytes(CInt(AES.KeySize / 8))
                AES.IV = key.GetBytes(CInt(AES.BlockSize / 8))

                AES.Mode = CipherMode.CBC

                Using cs As New CryptoStream(ms, AES.CreateEncryptor(), CryptoStreamMode.Write)
                    cs.Write(bytesToBeEncrypted, 0, bytesToBeEncrypted.Length)
                    cs.Close()
                End Using
                encryptedBytes = ms.ToArray()
            End Using
        End Using

        Return encryptedBytes
    End Function
End Class

End Namespace
