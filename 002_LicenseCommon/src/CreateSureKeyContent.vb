Imports System.Collections.ObjectModel

''' <summary>
''' Content for creating a SureKey under keyset PKKeyset; Api.ApiProcess fills in Keyset and
''' Countersign before sending it.
''' </summary>
<Serializable()>
Public Class CreateSureKeyContent
  Inherits ApiTransferObject

  Private _properties As Collection(Of ApiSureKeyProperty)

  Public Sub New()
    ' Starts empty so callers add properties to it directly; because the setter is private, the
    ' collection itself cannot be swapped from outside.
    Me.Properties = New Collection(Of ApiSureKeyProperty)
  End Sub

  Public Property PKKeyset As Integer

  Public Property CustomerName As String

  Public Property ViolationLimit As Integer

  Public Property TrialExpires As Date?

  Public Property Properties As Collection(Of ApiSureKeyProperty)
    Get
      Return _properties
    End Get
    Private Set(value As Collection(Of ApiSureKeyProperty))
      _properties = value
    End Set
  End Property

  ''' <summary>
  ''' Filled by the server with the primary key of the new SureKey.
  ''' </summary>
  Public Property PKSureKey As Integer

End Class
