''' <summary>
''' Outcome codes numbered 1 to 7, with Ok and Failed taking their values from other enums.
''' </summary>
Public Enum EnumInvalidateUsageAgainstServerResult
	[Ok] = EnumValidateResult.Ok
	[Failed] = EnumApiResult.Failed
	[NotFoundOnServer] = 3
	[InvalidKey] = 4
	UndecipherableSuretyPresent
	InstallKeyAlreadyInUsage
	InstallKeyRecalled
End Enum
