''' <summary>
''' Holds one filter condition as a keyset field, a filter type and an untyped value; the
''' parameterless constructor defaults to Name, None and Nothing.
''' </summary>
Public Class KeysetFilter

  Public Sub New()
    Me.FilterOn = EnumServerKeysetField.Name
    Me.FilterType = EnumServerFilterType.None
    Me.FilterValue = Nothing
  End Sub

  Public Sub New(filterOn As EnumServerKeysetField, filterType As EnumServerFilterType, value As Object)
    Me.FilterOn = filterOn
    Me.FilterType = filterType
    Me.FilterValue = value
  End Sub

  Public Property FilterOn As EnumServerKeysetField

  Public Property FilterType As EnumServerFilterType

  Public Property FilterValue As Object

End Class
