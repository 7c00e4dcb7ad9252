''' <summary>
''' Values 0 to 10; Ok to Revoked match EnumValidateResult, but Failed takes 5, which
''' EnumValidateResult gives PreValidateFailure.
''' </summary>
Public Enum EnumValidateAgainstServerResult
	None
	Ok = EnumValidateResult.Ok
	Violation = EnumValidateResult.Violation
	InvalidKey = EnumValidateResult.InvalidKey
	Revoked = EnumValidateResult.Revoked
	Failed = 5
	NotEnoughIdentifiers
	PreValidateFailure
	IncompleteRequest
	ServerSuretyRevision
	ServerVersionMissmatch
	InstallKeyExpired
End Enum
