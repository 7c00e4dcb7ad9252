''' <summary>
''' Element and attribute names that XmlDictionary writes and reads.
''' </summary>
Friend NotInheritable Class EngineConstants
  Public Const XMLDictionaryOperation_ItemElementName As String = "item"
  Public Const XMLDictionaryOperation_KeyElementName As String = "key"
  Public Const XMLDictionaryOperation_ValueElementName As String = "value"
  Public Const XMLDictionaryOperation_KeyAttributeName As String = "key"
  Public Const XMLDictionaryOperation_ValueAttributeName As String = "value"
End Class
