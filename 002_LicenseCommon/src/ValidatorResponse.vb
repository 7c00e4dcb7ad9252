''' <summary>
''' Holds a response's name, result and content, each initially an empty string.
''' </summary>
Public Class ValidatorResponse
   Public Property ResponseName As String = String.Empty
   Public Property ResponseResult As String = String.Empty
   Public Property ResponseContent As String = String.Empty
End Class
