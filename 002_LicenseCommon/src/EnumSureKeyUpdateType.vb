''' <summary>
''' Numbered 0 to 3 in declared order, so CustomerName is the default value.
''' </summary>
Public Enum EnumSureKeyUpdateType
	CustomerName
	ViolationLimit
	TrialExpires
	IsRevoked
End Enum
