<Serializable()>
Public Class UpdateSureKeyContent
  Inherits ApiTransferObject

  Public Property PKSureKey As Integer

  Public Property UpdateType As EnumSureKeyUpdateType

  ''' <summary>
  ''' The new value of the field that UpdateType names.
  ''' </summary>
  Public Property Value As Object

End Class
