Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts a text with AES under a key derived from a pass phrase, as Base64 so that an XML file
''' keeps it.
''' </summary>
Public Module Crypto

    Private Function CreateAes(ByVal passPhrase As String) As Aes
        Dim key As New Rfc2898DeriveBytes(passPhrase, Encoding.UTF8.GetBytes("BLAushaendigungen"), 1000)
        Dim aesAlg As Aes = Aes.Create()
        aesAlg.Key = key.GetBytes(32)
        aesAlg.IV = key.GetBytes(16)
        Return aesAlg
    End Function

    Public Function EncryptText(ByVal text As String, ByVal passPhrase As String) As String
        Using aesAlg As Aes = CreateAes(passPhrase)
            Dim data() As Byte = Encoding.UTF8.GetBytes(text)
            Return Convert.ToBase64String(aesAlg.CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Public Function DecryptText(ByVal text As String, ByVal passPhrase As String) As String
        Using aesAlg As Aes = CreateAes(passPhrase)
            Dim data() As Byte = Convert.FromBase64String(text)
            Return Encoding.UTF8.GetString(aesAlg.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

End Module
