''' <summary>
''' Ascending is 0, the default of an unset field, and Descending is 1.
''' </summary>
Public Enum EnumServerSortDirection
	Ascending
	Descending
End Enum
