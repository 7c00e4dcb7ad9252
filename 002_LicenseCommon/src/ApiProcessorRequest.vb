' Holds a request's name, content and version, starting as empty strings and version 0.0.0.0.
Imports System.Xml.Serialization

Public Class ApiProcessorRequest

   Public Property RequestName As String = String.Empty
   Public Property RequestContent As String = String.Empty
   Public Property RequestVersion As System.Version = New System.Version(0, 0, 0, 0)

End Class
