''' <summary>
''' Keyset fields: PKKeyset is 0, the default of an unset field, and Name is 1.
''' </summary>
Public Enum EnumServerKeysetField
	PKKeyset
	Name
End Enum
