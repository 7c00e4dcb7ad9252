''' <summary>
''' API content that sets Value on one property of a SureKey.
''' </summary>
<Serializable()>
Public Class UpdateSureKeyPropertyContent
  Inherits ApiTransferObject

  Public Property PKSureKey As Integer

  Public Property PKSureKeyProperty As Integer

  Public Property PKPropertyDefinition As Integer

  Public Property Value As String

End Class
