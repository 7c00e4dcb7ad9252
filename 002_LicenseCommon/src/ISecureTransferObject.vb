''' <summary>
''' Two read-write strings, ValidationCode and Keyset, which IApiTransferObject extends with
''' Countersign.
''' </summary>
Public Interface ISecureTransferObject

#Region "Properties"

	Property ValidationCode() As String
	Property Keyset() As String

#End Region
End Interface
