Public Enum EnumApiResult
	''' <summary>
	''' None is 0, the default of an unset field. Ok is 1 and Failed is 2.
	''' </summary>
	None
	Ok
	[Failed]
End Enum
