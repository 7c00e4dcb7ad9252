' Gets the current time from the server. It sends an empty ServerTimeTransferObject through the
' TransferClient under a fixed request name with the stored keyset and hash key, and returns the
' Value of the object sent back.
Imports License.Common
Imports StringProvider

Namespace ServerTime
    Friend Class ServerTimeProvider
        Implements Clocks.ITimeSource
        Private _client As ServiceTransport.TransferClient(Of ServerTimeTransferObject)
        Private _keyset As String
        Private _hashKey As String
        Public Sub New(ByVal client As ServiceTransport.TransferClient(Of ServerTimeTransferObject), ByVal keyset As String, ByVal hashKey As String)
            _keyset = keyset
            _client = client
            _hashKey = hashKey
        End Sub
        Public Function GetCurrentTime() As DateTime Implements Clocks.ITimeSource.GetCurrentTime
            Dim timeObject As New ServerTimeTransferObject()
            ' Any exchange failure, including a mismatched response name, reaches the caller;
            ' there is no fallback to the local clock.
            timeObject = _client.ExchangeTransferObject(StringLookup.c3cEDgKntK(5764), _keyset, _hashKey, timeObject)
            Return timeObject.Value
        End Function
    End Class
End Namespace
