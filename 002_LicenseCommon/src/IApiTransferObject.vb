''' <summary>
''' Adds a Countersign string to the ValidationCode and Keyset carried by ISecureTransferObject.
''' </summary>
Public Interface IApiTransferObject
	Inherits ISecureTransferObject

#Region "Properties"

	Property Countersign() As String

#End Region
End Interface
