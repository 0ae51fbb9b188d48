Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Round-trips the secrets the program stores itself (mail settings, proxy and SQL passwords,
''' remote and task caches). The result is Base64, so it survives the ASCII writers of the callers.
''' An empty string stays empty, so an unset setting decrypts to "".
''' </summary>
Module ClassEncrypt
    Private ReadOnly _salt As Byte() = Encoding.ASCII.GetBytes("PSP.ClassEncrypt")

    Private Function CreateAlgorithm() As SymmetricAlgorithm
        Dim alg As Aes = Aes.Create()
        Dim kdf As New Rfc2898DeriveBytes("PSP settings store", _salt, 1000)
        alg.Key = kdf.GetBytes(32)
        alg.IV = kdf.GetBytes(16)
        Return alg
    End Function

    Public Function Encrypt(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return ""
        Using alg As SymmetricAlgorithm = CreateAlgorithm(), enc As ICryptoTransform = alg.CreateEncryptor()
            Dim data As Byte() = Encoding.UTF8.GetBytes(text)
            Return Convert.ToBase64String(enc.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Public Function Decrypt(ByVal text As String) As String
        If String.IsNullOrEmpty(text) OrElse text.Trim.Length = 0 Then Return ""
        Using alg As SymmetricAlgorithm = CreateAlgorithm(), dec As ICryptoTransform = alg.CreateDecryptor()
            Dim data As Byte() = Convert.FromBase64String(text.Trim)
            Return Encoding.UTF8.GetString(dec.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function
End Module
