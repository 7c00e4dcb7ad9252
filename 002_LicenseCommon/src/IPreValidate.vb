''' <summary>
''' Hook taking keyset name, sure key, install Guid and property bag, answering Continue or Fail
''' from EnumPreValidationResult.
''' </summary>
Public Interface IPreValidate

#Region "Methods"

	Function PreValidate(ByVal keysetName As String, ByVal sureKey As String, ByVal installGuid As Guid, ByVal propertyBag As IDictionary(Of String, Object)) As EnumPreValidationResult

#End Region
End Interface
