''' <summary>
''' Base of every API content: the signed members that IApiTransferObject asks for.
''' </summary>
<Serializable()>
Public MustInherit Class ApiTransferObject
  Implements IApiTransferObject

  Public Property Keyset As String Implements ISecureTransferObject.Keyset

  Public Property ValidationCode As String Implements ISecureTransferObject.ValidationCode

  Public Property Countersign As String Implements IApiTransferObject.Countersign

End Class
