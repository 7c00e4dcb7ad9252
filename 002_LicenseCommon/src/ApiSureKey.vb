' Holds one key record tied to a keyset through FKKeyset, with its customer, revocation and trial
' state and a collection of ApiSureKeyProperty values.
Imports System.Collections.ObjectModel

Public Class ApiSureKey
  Private _properties As Collection(Of ApiSureKeyProperty)

  Public Property PKSureKey As Int32
  Public Property FKKeyset As Int32
  Public Property GuidValue As Guid
  Public Property KeyValue As String
  Public Property CustomerName As String
  Public Property IsRevoked As Boolean
  Public Property TrialExpires As Date?
  Public Property ViolationLimit As Integer

  Public Property Properties As Collection(Of ApiSureKeyProperty)
    Get
      Return _properties
    End Get
    Private Set(value As Collection(Of ApiSureKeyProperty))
      _properties = value
    End Set
  End Property

  Public Sub New()

    CustomerName = String.Empty
    GuidValue = Guid.Empty
    KeyValue = String.Empty
    TrialExpires = Nothing
    IsRevoked = False
    ViolationLimit = 1
    ' The collection is created once here and its setter is private, so callers add values to this
    ' same instance and never find it Nothing.
    Me.Properties = New Collection(Of ApiSureKeyProperty)()
  End Sub
End Class
