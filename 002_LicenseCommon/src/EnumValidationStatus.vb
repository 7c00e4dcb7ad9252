Public Enum EnumValidationStatus
	''' <summary>
	''' None is 0, meaning no status yet, Ok is 1 and Account_Activated is 2.
	''' </summary>
	None
	'Validates Offline
	Ok
	'Sent by the client, not yet validated by the server
	Account_Activated
End Enum
