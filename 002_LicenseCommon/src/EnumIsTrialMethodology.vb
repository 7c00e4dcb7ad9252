''' <summary>
''' ServerThenLocal is 0, so an unset value tries the server first.
''' </summary>
Public Enum EnumIsTrialMethodology
	'Method tries Server first, then LocalStore
	ServerThenLocal

	'Method ignores server as is end-to-end offline
	LocalOnly

	'Method ignores LocalStore as no desire for end-to-end offline
	ServerOnly
End Enum
