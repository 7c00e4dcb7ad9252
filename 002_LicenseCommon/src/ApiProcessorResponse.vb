Imports System.Xml.Serialization

Public Class ApiProcessorResponse

   ''' <summary>
   ''' Every string property starts empty rather than Nothing, and the version starts at 0.0.0.0.
   ''' </summary>
   Public Property ResponseName As String = String.Empty
   Public Property ResponseResult As String = String.Empty
   Public Property ResponseContent As String = String.Empty
   Public Property ResponseVersion As System.Version = New System.Version(0, 0, 0, 0)

End Class
