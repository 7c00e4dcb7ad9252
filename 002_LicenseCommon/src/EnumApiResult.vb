Public Enum EnumApiResult
	''' <summary>
	''' None is 0, the default of an unset field. Ok is 1, Failed is 2 and ApiError is 3.
	''' </summary>
	None
	Ok
	[Failed]
	ApiError
End Enum
