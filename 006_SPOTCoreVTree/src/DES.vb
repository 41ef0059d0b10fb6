Option Explicit On

Imports System
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' DES (CBC, PKCS7 padding) over a ByteBuilder. The key and IV are the first 16 bytes of the SHA-256 hash of the key string's UTF-8 bytes.
''' </summary>
Friend Class DES
  Enum CipherMode
    ENCRYPTION
    DECRYPTION
  End Enum

  Private ReadOnly keyBytes As Byte()
  Private ReadOnly iv As Byte()
  Private ReadOnly mode As CipherMode

  Sub New(key As String, mode As CipherMode)
    Dim hash As Byte() = SHA256.HashData(Encoding.UTF8.GetBytes(key))

    keyBytes = hash.AsSpan(0, 8).ToArray
    iv = hash.AsSpan(8, 8).ToArray
    Me.mode = mode
  End Sub

  Public Function Process(data As ByteBuilder) As ByteBuilder
    Using cipher As System.Security.Cryptography.DES = System.Security.Cryptography.DES.Create()
      cipher.Key = keyBytes

      If mode = CipherMode.ENCRYPTION Then
        Return New ByteBuilder(cipher.EncryptCbc(data.ToByteArray, iv))
      End If
      Return New ByteBuilder(cipher.DecryptCbc(data.ToByteArray, iv))
    End Using
  End Function
End Class
