Namespace LicenseKeys
  ''' <summary>
  ''' Turns a Guid into a product (install) key and back for one keyset. The factor is the
  ''' ProductKeyCodec parameter of 7 blocks of 4 characters; a key that does not fit it raises
  ''' InstallKeyException.
  ''' </summary>
  Public Class KeysetFactor

    ''' <summary>
    ''' The vector every keyset's Crypter uses.
    ''' </summary>
    Public Shared ReadOnly KeysetVector As String = "Surety.Keyset.IV"

    Private _codec As Global.ProductKeys.ProductKeyCodec

    Public Sub New(factor As String)
      _codec = New Global.ProductKeys.ProductKeyCodec(factor)
    End Sub

    Public Function ConvertToInstallKey(installGuid As Guid) As String
      Return _codec.Encode(installGuid)
    End Function

    Public Function ConvertFromInstallKey(installKey As String) As Guid
      Return _codec.Decode(installKey)
    End Function

  End Class
End Namespace
