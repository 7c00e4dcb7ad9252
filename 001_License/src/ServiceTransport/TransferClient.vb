' Sends secure transfer objects to the validation service over WCF. Each object is hashed into a
' ValidatorRequest, sent through a fresh ValidatorClient and checked by response name, and the
' reply content is turned back into the same type. The binding and address are fixed at
' construction and reused for every request.
Imports License.Common
Imports StringProvider

Namespace ServiceTransport
    Friend Class TransferClient(Of TTransferObject As {Class, ISecureTransferObject})
        Private _binding As System.ServiceModel.Channels.Binding
        Private _endpointAddress As System.ServiceModel.EndpointAddress
        Public Sub New( _
            ByVal binding As System.ServiceModel.Channels.Binding, _
            ByVal endpointAddress As System.ServiceModel.EndpointAddress)
            _binding = binding
            _endpointAddress = endpointAddress
        End Sub
        Public Sub New(ByVal address As Uri)
            Dim httpBinding As New System.ServiceModel.BasicHttpBinding()
            ' Transport security with no client credentials is set only when the lowercased scheme
            ' equals StringLookup entry 0. Any other scheme keeps BasicHttpBinding's default
            ' settings.
            If address.Scheme.ToLowerInvariant() = StringLookup.c3cEDgKntK(0) Then
                httpBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport
                httpBinding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.None
            End If

            _endpointAddress = New System.ServiceModel.EndpointAddress(address)
            _binding = httpBinding
        End Sub
        Public Function ValidateRequest(ByVal request As ValidatorRequest) As ValidatorResponse
            Dim client As New License.ClientSide.ServiceReference.ValidatorClient(_binding, _endpointAddress)
            Dim response As ValidatorResponse

            ' A new proxy is created per request and disposed when the call returns.
            Using client
                response = client.Validate(request)
            End Using

            ' A reply answering some other request is rejected before its content is used.
            If response.ResponseName <> request.RequestName Then Throw New InstallKeyException(StringLookup.c3cEDgKntK(14))

            Return response
        End Function

        Public Function ExchangeTransferObject(ByVal requestName As String, ByVal keyset As String, ByVal hashKey As String, ByVal transferObject As TTransferObject) As TTransferObject
            ' Keyset is set on the caller's own object before hashing, so the change stays visible
            ' to the caller afterwards.
            transferObject.Keyset = keyset
            Dim request As New ValidatorRequest
            request.RequestName = requestName
            request.RequestContent = TransferObjectHasher.Serialize(transferObject, hashKey)
            ' The same hashKey is used to read the response content, so both directions depend on
            ' one key.
            Dim result As TTransferObject = TransferObjectHasher.Deserialize(Of TTransferObject)(ValidateRequest(request).ResponseContent, hashKey)
            Return result
        End Function

    End Class
End Namespace
