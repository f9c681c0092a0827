Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the proxy password for AppSettings.xml with AES under the key held here, and keeps the
''' cipher bytes as Base64 text. An empty string encrypts to one padded block, so its text is not
''' empty, and decrypts to "" again.
''' </summary>
Public Class SimpleAES

    Private Shared ReadOnly Key As Byte() = {123, 217, 19, 11, 24, 26, 85, 45, 114, 184, 27, 162, 37, 112, 222, 209,
                                             241, 24, 175, 144, 173, 53, 196, 29, 24, 26, 17, 218, 131, 236, 53, 209}
    Private Shared ReadOnly Vector As Byte() = {146, 64, 191, 111, 23, 3, 113, 119, 231, 121, 221, 112, 79, 32, 114, 156}

    Public Function EncryptToString(text As String) As String
        Using algorithm As Aes = Aes.Create(), encryptor As ICryptoTransform = algorithm.CreateEncryptor(Key, Vector)
            Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(text)
            Return Convert.ToBase64String(encryptor.TransformFinalBlock(plainBytes, 0, plainBytes.Length))
        End Using
    End Function

    Public Function DecryptString(encryptedText As String) As String
        Using algorithm As Aes = Aes.Create(), decryptor As ICryptoTransform = algorithm.CreateDecryptor(Key, Vector)
            Dim cipherBytes As Byte() = Convert.FromBase64String(encryptedText)
            Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipherBytes, 0, cipherBytes.Length))
        End Using
    End Function

End Class
