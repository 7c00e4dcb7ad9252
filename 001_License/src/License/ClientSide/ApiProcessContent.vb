Imports License.Common

Namespace License.ClientSide
Partial Public NotInheritable Class Api

    ''' <summary>
    ''' Sends one API content to the server and returns the content it answers with. The content
    ''' names this login in Keyset and carries the API key as Countersign, and it is signed with the
    ''' API password; the answer must carry a signature made with the same password, else
    ''' InstallKeyException.
    ''' </summary>
    Private Function ApiProcess(Of T As {Class, IApiTransferObject})(requestName As String, content As T) As T
        content.Keyset = Me.loginName
        content.Countersign = Me.apiKey

        Dim request As New ApiProcessorRequest
        request.RequestName = requestName
        request.RequestContent = TransferObjectHasher.Serialize(content, Me.Password)
        request.RequestVersion = Me.GetType().Assembly.GetName().Version

        Return TransferObjectHasher.Deserialize(Of T)(ApiProcess(request).ResponseContent, Me.Password)
    End Function

End Class
End Namespace
