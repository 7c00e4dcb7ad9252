Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Hashes text with the algorithm that EnumHashSize names. A salted hash is Base64 of the hash
''' followed by its random salt. FOLD32 folds a SHA-256 hash into 4 bytes; FOLD16 folds it into 16
''' bits and gives them as 4 bytes of one decimal digit each (0 to 9), so "D1" spells 4 digits.
''' </summary>
Public Class Hasher

  Private Const SaltLength As Integer = 8

  Private _hashSize As EnumHashSize

  Public Sub New(hashSize As EnumHashSize)
    _hashSize = hashSize
  End Sub

  Public Function ComputeHashWithSalt(text As String) As String
    Dim salt(SaltLength - 1) As Byte
    Using random As New RNGCryptoServiceProvider()
      random.GetBytes(salt)
    End Using

    Return Convert.ToBase64String(ComputeHash(text, salt).Concat(salt).ToArray())
  End Function

  ''' <summary>
  ''' Text that is not Base64 throws FormatException; a value too short to hold a salt is no match.
  ''' </summary>
  Public Function IsHashWithSaltMatch(text As String, hashWithSalt As String) As Boolean
    Dim stored As Byte() = Convert.FromBase64String(hashWithSalt)
    If stored.Length <= SaltLength Then
      Return False
    End If

    Dim salt As Byte() = stored.Skip(stored.Length - SaltLength).ToArray()
    Return ComputeHash(text, salt).Concat(salt).SequenceEqual(stored)
  End Function

  Public Function ComputeHashToBytes(text As String) As IList(Of Byte)
    Return ComputeHash(text, New Byte() {})
  End Function

  Private Function ComputeHash(text As String, salt As Byte()) As Byte()
    Dim data As Byte() = Encoding.UTF8.GetBytes(text).Concat(salt).ToArray()

    Select Case _hashSize
      Case EnumHashSize.SHA1
        Return SHA1.Create().ComputeHash(data)
      Case EnumHashSize.SHA256
        Return SHA256.Create().ComputeHash(data)
      Case EnumHashSize.SHA384
        Return SHA384.Create().ComputeHash(data)
      Case EnumHashSize.SHA512
        Return SHA512.Create().ComputeHash(data)
      Case EnumHashSize.FOLD32
        Return Fold(SHA256.Create().ComputeHash(data), 4)
      Case EnumHashSize.FOLD16
        Dim folded As Byte() = Fold(SHA256.Create().ComputeHash(data), 2)
        Dim value As Integer = ((CInt(folded(0)) << 8) Or folded(1)) Mod 10000
        Return New Byte() {CByte(value \ 1000), CByte(value \ 100 Mod 10), CByte(value \ 10 Mod 10), CByte(value Mod 10)}
      Case Else
        Throw New NotImplementedException()
    End Select
  End Function

  ''' <summary>
  ''' XORs every byte of the hash into a result of the given length.
  ''' </summary>
  Private Shared Function Fold(hash As Byte(), length As Integer) As Byte()
    Dim result(length - 1) As Byte
    For i As Integer = 0 To hash.Length - 1
      result(i Mod length) = result(i Mod length) Xor hash(i)
    Next
    Return result
  End Function

End Class
