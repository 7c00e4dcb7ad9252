''' <summary>
''' Numbered 1 to 5, the first three reusing EnumValidateResult values, so NotFoundOnServer is 2.
''' </summary>
Public Enum EnumInvalidateUsageResult
	[Ok] = EnumValidateResult.Ok
	[NotFoundOnServer] = EnumValidateResult.Violation
	[InvalidKey] = EnumValidateResult.InvalidKey
	UndecipherableSuretyPresent
	InstallKeyAlreadyInUsage
End Enum
