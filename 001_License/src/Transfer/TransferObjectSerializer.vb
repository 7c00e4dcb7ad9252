Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Imports License.Common

Namespace Transfer
''' <summary>
''' Serializes transfer objects to XML, applying a keyset-based hash before writing and checking it
''' after reading.
''' </summary>
Friend Class TransferObjectSerializer(Of TTransferObjectType As ISecureTransferObject)

#Region "Fields"

  Private _keysetName As String

#End Region

#Region "Interface"

#Region "Constructor"

  Public Sub New(ByVal keysetName As String)

    _keysetName = keysetName

  End Sub

#End Region

#Region "Serialize"

  Public Function Serialize(ByVal transferObject As TTransferObjectType) As String

    ' apply the hash to the object
    Dim hasher As New TransferObjectHasher(_keysetName)
    hasher.ApplyHash(transferObject)

    ' define the streams
    Dim memorystream As MemoryStream = Nothing
    Dim streamwriter As StreamWriter = Nothing

    ' the serialized bytes
    Dim serializedBytes As Byte()
    Try
      ' create the memoryStream
      memorystream = New MemoryStream()

      ' define the stream writer
      streamwriter = New StreamWriter(memorystream, Encoding.UTF8)

      ' create the serializer
      Dim xmlserializer As New XmlSerializer(GetType(TTransferObjectType))

      ' serialize the object
      xmlserializer.Serialize(streamwriter, transferObject)

      ' flush the writer
      streamwriter.Flush()

      ' get the serialized bytes
      serializedBytes = memorystream.ToArray()
    Finally

      ' close the writer
      If (streamwriter Is Nothing) = False Then
        streamwriter.Close()
        ' Closing the writer also closes the memory stream, so the reference is cleared to skip a
        ' second close.
        memorystream = Nothing
      End If
      If (memorystream Is Nothing) = False Then
        memorystream.Close()
      End If
    End Try

    ' return the serialized object
    Return Encoding.UTF8.GetString(serializedBytes)

  End Function

#End Region

#Region "DeSerialize"

  Public Function Deserialize(ByVal serializedObject As String) As TTransferObjectType

    ' define the xml serializer
    Dim xmlserializer As XmlSerializer

    ' define the streams
    Dim memorystream As MemoryStream = Nothing
    Dim streamreader As StreamReader = Nothing

    ' deserialize the object
    Dim newObject As TTransferObjectType
    Try
      ' create the memoryStream
      memorystream = New MemoryStream(Encoding.UTF8.GetBytes(serializedObject))

      ' define the steam reader
      streamreader = New StreamReader(memorystream)

      ' create the serializer
      xmlserializer = New XmlSerializer(GetType(TTransferObjectType))

      ' deserialize the object
      Try
        ' XmlSerializer wraps malformed or mismatched XML in InvalidOperationException. It is
        ' rethrown as InstallKeyException with the original as inner exception.
        newObject = CType(xmlserializer.Deserialize(streamreader), TTransferObjectType)
      Catch ex As InvalidOperationException
        Throw New InstallKeyException("Version of installation key is invalid.", ex)
      End Try

      ' close the file stream
      streamreader.Close()
      streamreader = Nothing
      memorystream = Nothing
    Finally

      ' close the filestream if
      ' an exception occures
      If (streamreader Is Nothing) = False Then
        streamreader.Close()
        streamreader = Nothing
        memorystream = Nothing
      End If
      If (memorystream Is Nothing) = False Then
        memorystream.Close()
      End If
    End Try

    ' create a hasher to verify the objects hash
    Dim hasher As New TransferObjectHasher(_keysetName)

    ' verify the hash
    If Not hasher.IsValid(newObject) Then
      Throw New InstallKeyException("Version of installation key is invalid.")
    End If

    ' return the object
    Return newObject

  End Function

#End Region

#End Region

End Class
End Namespace
