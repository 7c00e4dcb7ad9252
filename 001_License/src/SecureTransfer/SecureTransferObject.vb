' Carries a keyset, a timestamp and a validation code, and turns itself into a string and back
' through TransferObjectSerializer, keyed by the caller's key. Keyset and ValidationCode belong to
' ISecureTransferObject; Timestamp exists only on this class.
Imports License.Common
Imports Transfer

Namespace SecureTransfer
    Friend Class SecureTransferObject
        Implements ISecureTransferObject
        Private _timestamp As DateTime
        Private _validationCode As String
        Private _keyset As String

#Region "Secure Transfer members"
        Public Property Keyset() As String Implements ISecureTransferObject.Keyset
            Get
                Return _keyset
            End Get
            Set(ByVal value As String)
                _keyset = value
            End Set
        End Property
        ''' <summary>
        ''' Not part of ISecureTransferObject, so code that holds only the interface can't reach it.
        ''' </summary>
        Public Property Timestamp() As DateTime
            Get
                Return _timestamp
            End Get
            Set(ByVal value As DateTime)
                _timestamp = value
            End Set
        End Property
        Public Property ValidationCode() As String Implements ISecureTransferObject.ValidationCode
            Get
                Return _validationCode
            End Get
            Set(ByVal value As String)
                _validationCode = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Builds a new serializer from the key on every call; no serializer is kept between calls.
        ''' </summary>
        Public Shared Function Serialize( _
            ByVal transferObject As SecureTransferObject, _
            ByVal key As String) As String
            Dim serializer As New TransferObjectSerializer(Of SecureTransferObject)(key)
            Return serializer.Serialize(transferObject)
        End Function
        Public Shared Function Deserialize( _
            ByVal content As String, _
            ByVal key As String) _
            As SecureTransferObject

            ' Builds a fresh serializer from the key in the same way as Serialize, then returns
            ' the object that serializer produces from content.
            Dim serializer As New TransferObjectSerializer(Of SecureTransferObject)(key)
            Return serializer.Deserialize(content)
        End Function

    End Class
End Namespace
