''' <summary>
''' Sort order passed to Api.ReadSureKeys together with a SureKeyFilter; the parameterless form
''' sorts by CustomerName in ascending order, and the other form stores its field and direction
''' unchecked.
''' </summary>
Public Class SureKeySort

  ''' <summary>
  ''' Defaults to sorting ascending on CustomerName.
  ''' </summary>
  Public Sub New()
    Me.SortOn = EnumServerSureKeyField.CustomerName
    Me.SortDirection = EnumServerSortDirection.Ascending
  End Sub

  Public Sub New(field As EnumServerSureKeyField, sortDirection As EnumServerSortDirection)
    Me.SortOn = field
    Me.SortDirection = sortDirection
  End Sub

  Public Property SortOn As EnumServerSureKeyField

  Public Property SortDirection As EnumServerSortDirection

End Class
