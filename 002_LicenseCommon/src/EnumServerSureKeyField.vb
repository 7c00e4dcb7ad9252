''' <summary>
''' Fields are numbered 0 to 4 in declared order, so reordering them changes their numbers.
''' </summary>
Public Enum EnumServerSureKeyField
	PKSureKey
	CustomerName
	FKKeyset
	KeyValue
	KeysetName
End Enum
