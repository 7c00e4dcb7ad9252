Public Class SureKeyFilter

  ''' <summary>
  ''' Defaults to filter type None on CustomerName, with no value.
  ''' </summary>
  Public Sub New()
    Me.FilterOn = EnumServerSureKeyField.CustomerName
    Me.FilterType = EnumServerFilterType.None
    Me.FilterValue = Nothing
  End Sub

  Public Sub New(filterOn As EnumServerSureKeyField, filterType As EnumServerFilterType, value As Object)
    Me.FilterOn = filterOn
    Me.FilterType = filterType
    Me.FilterValue = value
  End Sub

  Public Property FilterOn As EnumServerSureKeyField

  Public Property FilterType As EnumServerFilterType

  Public Property FilterValue As Object

End Class
