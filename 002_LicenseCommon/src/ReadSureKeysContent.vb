' Bundles the filters, sorts, Skip and Limit of a SureKey query with an ApiSureKey collection and
' a ReturnProperties flag, in one serializable ApiTransferObject.
Imports System.Collections.ObjectModel

<Serializable()>
Public Class ReadSureKeysContent
  Inherits ApiTransferObject

  Private _filters As Collection(Of SureKeyFilter)
  Private _sorts As Collection(Of SureKeySort)
  Private _sureKeys As Collection(Of ApiSureKey)

  ''' <summary>
  ''' All three collections are created here and have private setters, so callers fill them with Add
  ''' instead of replacing them, and none is Nothing after construction.
  ''' </summary>
  Public Sub New()
    Me.SureKeys = New Collection(Of ApiSureKey)
    Me.Filters = New Collection(Of SureKeyFilter)
    Me.Sorts = New Collection(Of SureKeySort)
    Me.ReturnProperties = False
  End Sub

  Public Property Filters As Collection(Of SureKeyFilter)
    Get
      Return _filters
    End Get
    Private Set(value As Collection(Of SureKeyFilter))
      _filters = value
    End Set
  End Property

  Public Property Sorts As Collection(Of SureKeySort)
    Get
      Return _sorts
    End Get
    Private Set(value As Collection(Of SureKeySort))
      _sorts = value
    End Set
  End Property

  ''' <summary>
  ''' Skip and Limit are left at the Integer default of 0 unless a caller sets them.
  ''' </summary>
  Public Property Skip As Integer

  Public Property Limit As Integer

  Public Property SureKeys As Collection(Of ApiSureKey)
    Get
      Return _sureKeys
    End Get
    Private Set(value As Collection(Of ApiSureKey))
      _sureKeys = value
    End Set
  End Property

  Public Property ReturnProperties As Boolean

End Class
