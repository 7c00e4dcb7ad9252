''' <summary>
''' This starts at 1, so 0 matches no result: Violation 2, InvalidKey 3, Revoked 4,
''' PreValidateFailure 5, ServerSuretyRevision 6, ServerVersionMismatch 7.
''' </summary>
Public Enum EnumValidateResult
	'Validates Against Server
	Ok = 1
	Violation
	InvalidKey
	Revoked
	PreValidateFailure
	ServerSuretyRevision
	ServerVersionMismatch
End Enum
