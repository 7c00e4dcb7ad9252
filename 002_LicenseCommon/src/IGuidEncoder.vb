''' <summary>
''' Turns a Guid into a string and a string into a Guid, visible only within its assembly.
''' </summary>
Friend Interface IGuidEncoder

#Region "Methods"

	Function Encode(ByVal guid As Guid) As String

	Function Decode(ByVal s As String) As Guid

#End Region
End Interface
