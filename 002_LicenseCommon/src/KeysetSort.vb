''' <summary>
''' Pairs a keyset field with a sort direction. Both constructors set both values, and the public
''' setters let callers change either one afterwards.
''' </summary>
Public Class KeysetSort

  ''' <summary>
  ''' Defaults to sorting ascending on Name.
  ''' </summary>
  Public Sub New()
    Me.SortOn = EnumServerKeysetField.Name
    Me.SortDirection = EnumServerSortDirection.Ascending
  End Sub

  Public Sub New(field As EnumServerKeysetField, sortDirection As EnumServerSortDirection)
    Me.SortOn = field
    Me.SortDirection = sortDirection
  End Sub

  Public Property SortOn As EnumServerKeysetField

  Public Property SortDirection As EnumServerSortDirection

End Class
