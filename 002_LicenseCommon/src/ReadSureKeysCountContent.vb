' Pairs a SureKey filter collection with an integer Count in a serializable ApiTransferObject.
Imports System.Collections.ObjectModel

<Serializable()>
Public Class ReadSureKeysCountContent
  Inherits ApiTransferObject

  Private _filters As Collection(Of SureKeyFilter)

  ''' <summary>
  ''' Filters is created only here and has a private setter, so callers can only add to it.
  ''' </summary>
  Public Sub New()
    Me.Filters = New Collection(Of SureKeyFilter)
  End Sub

  Public Property Filters As Collection(Of SureKeyFilter)
    Get
      Return _filters
    End Get
    Private Set(value As Collection(Of SureKeyFilter))
      _filters = value
    End Set
  End Property

  Public Property Count As Integer

End Class
