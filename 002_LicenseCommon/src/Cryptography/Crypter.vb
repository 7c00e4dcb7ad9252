Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Cryptography
  ''' <summary>
  ''' Encrypts text with AES (key derived from the password, the vector as salt and IV) and seals
  ''' it with an HMAC-SHA256 tag, giving Base64. Decrypting with another password, or text that is
  ''' damaged or not Base64, raises CryptographicException.
  ''' </summary>
  Public Class Crypter

    ''' <summary>
    ''' Byte length of an HMAC-SHA256 tag; Encrypt appends the tag after the cipher and Decrypt cuts
    ''' that many bytes off the end.
    ''' </summary>
    Private Const TagLength As Integer = 32

    Private _key As Byte()
    Private _tagKey As Byte()
    Private _vector As Byte()

    Public Sub New(password As String, vector As String)
      _vector = Encoding.UTF8.GetBytes(vector)
      ' The vector bytes are the PBKDF2 salt, with 1000 iterations; the two successive GetBytes
      ' calls give different keys, the first for AES-256 and the second for the tag, so changing
      ' their order or sizes makes earlier output undecryptable.
      Using derive As New Rfc2898DeriveBytes(password, _vector, 1000)
        _key = derive.GetBytes(32)
        _tagKey = derive.GetBytes(32)
      End Using
    End Sub

    Public Function Encrypt(text As String) As String
      Dim cipher As Byte() = Transform(Encoding.UTF8.GetBytes(text), True)
      Using tag As New HMACSHA256(_tagKey)
        ' Encrypt-then-MAC: the tag covers the cipher bytes, and the output is the cipher followed
        ' by its 32-byte tag.
        Return Convert.ToBase64String(cipher.Concat(tag.ComputeHash(cipher)).ToArray())
      End Using
    End Function

    Public Function Decrypt(text As String) As String
      Dim sealed As Byte()
      Try
        ' Nothing is treated as an empty string, which then fails the length check.
        sealed = Convert.FromBase64String(If(text, String.Empty))
      Catch ex As FormatException
        Throw New CryptographicException("The encrypted text is not Base64.", ex)
      End Try

      ' A value of 32 bytes or fewer cannot hold both the tag and any cipher.
      If sealed.Length <= TagLength Then
        Throw New CryptographicException("The encrypted text is too short.")
      End If

      Dim cipher As Byte() = sealed.Take(sealed.Length - TagLength).ToArray()
      Using tag As New HMACSHA256(_tagKey)
        ' The tag is checked before decrypting, so a wrong password is reported here rather than
        ' as a padding error or garbled text.
        If Not tag.ComputeHash(cipher).SequenceEqual(sealed.Skip(cipher.Length)) Then
          Throw New CryptographicException("The encrypted text does not match this password.")
        End If
      End Using

      Return Encoding.UTF8.GetString(Transform(cipher, False))
    End Function

    Private Function Transform(data As Byte(), encrypting As Boolean) As Byte()
      Using algorithm As Aes = Aes.Create()
        Dim iv(15) As Byte
        ' The IV is the first 16 bytes of the vector, zero-padded when it is shorter; KeysetVector
        ' "Surety.Keyset.IV" is 16 UTF-8 bytes and fills it exactly.
        Array.Copy(_vector, iv, Math.Min(_vector.Length, iv.Length))
        Using transformer As ICryptoTransform = If(encrypting, algorithm.CreateEncryptor(_key, iv), algorithm.CreateDecryptor(_key, iv))
          Return transformer.TransformFinalBlock(data, 0, data.Length)
        End Using
      End Using
    End Function

  End Class
End Namespace
