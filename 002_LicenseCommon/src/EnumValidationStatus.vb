Public Enum EnumValidationStatus
	''' <summary>
	''' None is 0, meaning no status yet, and Ok is 1.
	''' </summary>
	None
	'Validates Offline
	Ok
End Enum
