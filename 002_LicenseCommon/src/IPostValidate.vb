''' <summary>
''' Hook taking keyset name, sure key, an integer usage number and a property bag, returning
''' nothing.
''' </summary>
Public Interface IPostValidate

#Region "Methods"

	Sub PostValidate(ByVal keysetName As String, ByVal sureKey As String, ByVal pkUsageValidation As Integer, ByVal propertyBag As IDictionary(Of String, Object))

#End Region
End Interface
