''' <summary>
''' Match kinds numbered 0 to 5 in declared order, None being 0, the default.
''' </summary>
Public Enum EnumServerFilterType
	None
	Equals
	NotEquals
	[BeginsWith]
	Contains
	EndsWith
End Enum
