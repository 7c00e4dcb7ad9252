''' <summary>
''' Parameter names that XmlDictionary reports.
''' </summary>
Friend NotInheritable Class EngineStrings
  Public Const XMLDictionaryOperation_ValidateNotNull As String = "reader"
  Public Const XMLDictionaryOperation_ValidateWriterNotNull As String = "writer"
End Class
