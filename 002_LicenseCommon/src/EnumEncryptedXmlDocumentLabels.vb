''' <summary>
''' The root element name of a surety stored encrypted.
''' </summary>
Public Enum EnumEncryptedXmlDocumentLabels
	SuretyXml
End Enum
