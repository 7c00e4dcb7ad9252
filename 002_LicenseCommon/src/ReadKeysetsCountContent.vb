' Pairs a keyset filter collection with an integer Count in a serializable ApiTransferObject.
Imports System.Collections.ObjectModel

<Serializable()>
Public Class ReadKeysetsCountContent
  Inherits ApiTransferObject

  Private _filters As Collection(Of KeysetFilter)

  ''' <summary>
  ''' Filters is created only here and has a private setter, so callers can only add to it.
  ''' </summary>
  Public Sub New()
    Me.Filters = New Collection(Of KeysetFilter)
  End Sub

  Public Property Filters As Collection(Of KeysetFilter)
    Get
      Return _filters
    End Get
    Private Set(value As Collection(Of KeysetFilter))
      _filters = value
    End Set
  End Property

  Public Property Count As Integer

End Class
