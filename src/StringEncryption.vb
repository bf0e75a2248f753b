Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the passwords kept in ZarukySet.xml with a key text: AES with a key derived from the
''' text, a new random IV each time, and Base64 output (IV followed by the cipher text). Decrypt
''' takes back what Encrypt gave under the same key text; an empty text stays empty.
''' </summary>
Public Class StringEncryption

    Private ReadOnly Key() As Byte

    Public Sub New(ByVal keyText As String)
        Using sha As SHA256 = SHA256.Create()
            Key = sha.ComputeHash(Encoding.UTF8.GetBytes(keyText))
        End Using
    End Sub

    Public Function Encrypt(ByVal plainText As String) As String
        If plainText = "" Then Return ""
        Using aes As Aes = Aes.Create()
            aes.Key = Key
            aes.GenerateIV()
            Using ms As New MemoryStream()
                ms.Write(aes.IV, 0, aes.IV.Length)
                Using cs As New CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write)
                    Dim data() As Byte = Encoding.UTF8.GetBytes(plainText)
                    cs.Write(data, 0, data.Length)
                End Using
                Return Convert.ToBase64String(ms.ToArray())
            End Using
        End Using
    End Function

    Public Function Decrypt(ByVal cipherText As String) As String
        If cipherText = "" Then Return ""
        Dim data() As Byte = Convert.FromBase64String(cipherText)
        Using aes As Aes = Aes.Create()
            aes.Key = Key
            Dim iv(aes.BlockSize \ 8 - 1) As Byte
            Array.Copy(data, iv, iv.Length)
            aes.IV = iv
            Using decryptor As ICryptoTransform = aes.CreateDecryptor()
                Dim plain() As Byte = decryptor.TransformFinalBlock(data, iv.Length, data.Length - iv.Length)
                Return Encoding.UTF8.GetString(plain)
            End Using
        End Using
    End Function

End Class
