''' <summary>
''' Its only member is String, set to 1, so an unset 0 names no member.
''' </summary>
Public Enum EnumSuretyPropertyType
	[String] = 1
End Enum
