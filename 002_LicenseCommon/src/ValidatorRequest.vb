''' <summary>
''' Holds a request name and content, both starting as empty strings.
''' </summary>
Public Class ValidatorRequest
   Public Property RequestName As String = String.Empty
   Public Property RequestContent As String = String.Empty
End Class
