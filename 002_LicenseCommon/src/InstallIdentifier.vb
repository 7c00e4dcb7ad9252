''' <summary>
''' One identifier of this installation, kept only as a hash of its value so the surety carries no
''' readable machine data. Two identifiers match when their HashedValue is equal.
''' </summary>
<Serializable()>
Public Class InstallIdentifier

  Public Sub New()
    Me.Name = String.Empty
    Me.HashedValue = String.Empty
  End Sub

  Public Sub New(name As String, value As String)
    Me.Name = name
    Me.HashedValue = Convert.ToBase64String(DirectCast(New Hasher(EnumHashSize.SHA256).ComputeHashToBytes(value), Byte()))
  End Sub

  Public Property Name As String

  Public Property HashedValue As String

End Class
