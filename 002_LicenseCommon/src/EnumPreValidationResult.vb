''' <summary>
''' Answer from IPreValidate.PreValidate: Continue is 0, the default, and Fail is 1.
''' </summary>
Public Enum EnumPreValidationResult
	[Continue]
	[Fail]
End Enum
