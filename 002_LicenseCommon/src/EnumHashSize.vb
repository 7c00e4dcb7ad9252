''' <summary>
''' Values follow position, from SHA1 = 0 to FOLD16 = 5. Inserting a member shifts every later
''' number.
''' </summary>
Public Enum EnumHashSize
	'Actual Hashes
	SHA1

	SHA256
	SHA384
	SHA512

	'For casting Sure Keys into something compact
	FOLD32

	FOLD16
End Enum
