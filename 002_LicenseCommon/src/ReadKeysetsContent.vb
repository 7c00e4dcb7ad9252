' Bundles the filters, sorts, Skip and Limit of a keyset query with an ApiKeyset collection and a
' ReturnProperties flag, in one serializable ApiTransferObject.
Imports System.Collections.ObjectModel

<Serializable()>
Public Class ReadKeysetsContent
  Inherits ApiTransferObject

  Private _filters As Collection(Of KeysetFilter)
  Private _sorts As Collection(Of KeysetSort)
  Private _keysets As Collection(Of ApiKeyset)

  ''' <summary>
  ''' All three collections are created here and have private setters, so callers fill them with Add
  ''' instead of replacing them, and none is Nothing after construction.
  ''' </summary>
  Public Sub New()
    Me.Keysets = New Collection(Of ApiKeyset)
    Me.Filters = New Collection(Of KeysetFilter)
    Me.Sorts = New Collection(Of KeysetSort)
    Me.ReturnProperties = False
  End Sub

  Public Property Filters As Collection(Of KeysetFilter)
    Get
      Return _filters
    End Get
    Private Set(value As Collection(Of KeysetFilter))
      _filters = value
    End Set
  End Property

  Public Property Sorts As Collection(Of KeysetSort)
    Get
      Return _sorts
    End Get
    Private Set(value As Collection(Of KeysetSort))
      _sorts = value
    End Set
  End Property

  ''' <summary>
  ''' Skip and Limit are left at the Integer default of 0 unless a caller sets them.
  ''' </summary>
  Public Property Skip As Integer

  Public Property Limit As Integer

  Public Property Keysets As Collection(Of ApiKeyset)
    Get
      Return _keysets
    End Get
    Private Set(value As Collection(Of ApiKeyset))
      _keysets = value
    End Set
  End Property

  Public Property ReturnProperties As Boolean

End Class
