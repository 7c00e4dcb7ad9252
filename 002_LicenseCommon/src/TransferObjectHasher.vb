Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Stamps a secure transfer object with an encrypted, salted SHA-256 hash of a canonical string
''' built from its XML, and checks that stamp on load. Both ends must use the same password.
''' </summary>
Public Class TransferObjectHasher

   Private password As String

   Public Sub New(ByVal password As String)
      Me.password = password
   End Sub

   Public Sub ApplyHash(ByVal transferObject As ISecureTransferObject)
      If transferObject Is Nothing Then
         Throw New ArgumentNullException(NameOf(transferObject))
      End If

      Dim xml As String = TransferObjectSerialize(transferObject)
      Dim doc As XmlDocument = New XmlDocument()
      doc.LoadXml(xml)

      Dim hash As String = GenerateNodeValues(doc.DocumentElement)

      Dim hasher As New Hasher(EnumHashSize.SHA256)
      Dim crypter As Crypter

      ' The salted hash goes into ValidationCode and is then replaced by its encrypted form, so
      ' the stored stamp cannot be checked or rebuilt without the password.
      transferObject.ValidationCode = hasher.ComputeHashWithSalt(hash)

      crypter = New Crypter(password, KeysetFactor.KeysetVector)
      transferObject.ValidationCode = crypter.Encrypt(transferObject.ValidationCode)
   End Sub

   ''' <summary>
   ''' Builds the canonical string from the element name, its ordered attributes, then child
   ''' elements and text in document order. For &lt;A x="1"&gt;&lt;B&gt;t&lt;/B&gt;&lt;/A&gt; the
   ''' result is "Ax1Bt".
   ''' </summary>
   Private Function GenerateNodeValues(ByVal node As XmlNode) As String

      Dim sb As New StringBuilder()
      Dim childIterator As IEnumerator

      ' A Signature or ValidationCode element and its whole subtree add nothing, so the stamp
      ' never feeds its own hash and changes inside a signature never affect it.
      If node.Name = "Signature" OrElse node.Name = "ValidationCode" Then

         Return String.Empty

      Else

         ' We'll use the node name as a salt value, for every element node
         sb.Append(node.Name)

         ' To continue adding interesting salt, let's add the node attributes
         If node.Attributes IsNot Nothing AndAlso node.Attributes.Count > 0 Then
            sb.Append(GenerateAttributeValues(node.Attributes))
         End If

         ' We'll go through the child nodes and concatenate data from those components
         ' into the result of this node:
         If node.ChildNodes.Count > 0 Then

            childIterator = node.ChildNodes.GetEnumerator
            While childIterator.MoveNext
               Dim cursorNode As XmlNode = CType(childIterator.Current, XmlNode)

               ' If the child has sub elements, we'll get the node values of those also
               If TypeOf cursorNode Is XmlElement Then
                  sb.Append(GenerateNodeValues(cursorNode))
               End If

               ' If the child has text (not just sub element, but content text)
               ' place the text in the salt.
               If TypeOf cursorNode Is XmlText Then
                  sb.Append(cursorNode.Value)
               End If

            End While

            If TypeOf childIterator Is IDisposable Then
               CType(childIterator, IDisposable).Dispose()
            End If

         End If

         ' We have the value for this node: its name plus the value of all of the children.
         ' Returning this to the parent node.
         Return sb.ToString

      End If

   End Function

   ''' <summary>
   ''' Sorting by name makes the result independent of attribute order in the XML. For
   ''' ActivationKey="A", Zeta="z", CompanyKey="C", Beta="b" the result is
   ''' "ActivationKeyACompanyKeyCBetabZetaz". A missing key adds nothing.
   ''' </summary>
   Private Function GenerateAttributeValues(ByVal xmlAttributes As XmlAttributeCollection) As String
      Dim sortList As SortedList(Of String, String)
      Dim sb As New StringBuilder()
      Dim iterator As IEnumerator
      Dim attribute As XmlAttribute
      Dim activationKey As String = String.Empty
      Dim companyKey As String = String.Empty

      ' Put into order so that every time we hash this, we get the same result
      sortList = New SortedList(Of String, String)
      iterator = xmlAttributes.GetEnumerator
      While iterator.MoveNext
         attribute = CType(iterator.Current, XmlAttribute)
         sortList.Add(attribute.Name, attribute.Value)
      End While

      ' Place the activation and company key into the front, and add others to the end
      For Each activationAttribute As KeyValuePair(Of String, String) In sortList
         If activationAttribute.Key = "ActivationKey" Then
            activationKey = "ActivationKey" & activationAttribute.Value
         ElseIf activationAttribute.Key = "CompanyKey" Then
            companyKey = "CompanyKey" & activationAttribute.Value
         Else
            sb.Append(activationAttribute.Key)
            sb.Append(activationAttribute.Value)
         End If
      Next

      ' Specifically, we won't add the ValidationCode to the string we're creating.
      ' Only the contents of the attribute values.
      '
      ' Next going back into the items (company key and activation) into the salt value, first
      ' before the rest of the attributes:
      sb.Insert(0, companyKey)
      ' This is inserted at position 0 after the company key, so the activation key ends up first.
      sb.Insert(0, activationKey)

      Return sb.ToString
   End Function

   ''' <summary>
   ''' Rebuilds the canonical string and compares it with the decrypted stamp. A
   ''' CryptographicException during this check yields False; other exceptions propagate.
   ''' </summary>
   Public Function IsValid(ByVal transferObject As ISecureTransferObject) As Boolean
      If transferObject Is Nothing Then
         Throw New ArgumentNullException(NameOf(transferObject))
      End If

      Dim xml As String = TransferObjectSerialize(transferObject)
      Dim doc As XmlDocument = New XmlDocument()
      doc.LoadXml(xml)

      Dim values As String = GenerateNodeValues(doc.DocumentElement)
      Dim hasher As Hasher
      Dim crypter As Crypter

      hasher = New Hasher(EnumHashSize.SHA256)
      crypter = New Crypter(password, KeysetFactor.KeysetVector)
      Try
         Return hasher.IsHashWithSaltMatch(values, crypter.Decrypt(CStr(transferObject.ValidationCode)))
      Catch ex As System.Security.Cryptography.CryptographicException
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Serializes by runtime type, so members of derived classes are part of the hash. ApplyHash and
   ''' IsValid must share this path for their strings to match.
   ''' </summary>
   Private Function TransferObjectSerialize(ByVal transferObject As ISecureTransferObject) As String
      Dim sb As New StringBuilder
      Dim sw As TextWriter

      sw = New StringWriter(sb, CultureInfo.InvariantCulture)

      Using sw
         Dim s As New XmlSerializer(transferObject.GetType())
         s.Serialize(sw, transferObject)
         sw.Flush()
      End Using

      Return sb.ToString
   End Function

    Public Shared Function Serialize(ByVal transferObject As ISecureTransferObject, ByVal password As String) As String
        Dim result() As Byte
        Dim serializer As XmlSerializer
        Dim hasher As New TransferObjectHasher(password)
        Dim streamWriter As StreamWriter = Nothing
        Dim memoryStream As MemoryStream = Nothing

        ' ApplyHash changes the caller's object, because ValidationCode is overwritten before the
        ' object is written out.
        hasher.ApplyHash(transferObject)

        Try
            memoryStream = New MemoryStream
            streamWriter = New StreamWriter(memoryStream, Encoding.UTF8)
            serializer = New XmlSerializer(transferObject.GetType())
            serializer.Serialize(streamWriter, transferObject)
            streamWriter.Flush()

            result = memoryStream.ToArray
            ' Closing the writer also closes the stream, so both are set to Nothing and the
            ' Finally block closes nothing twice.
            streamWriter.Close()
            streamWriter = Nothing
            memoryStream = Nothing
        Finally
            If streamWriter IsNot Nothing Then
                streamWriter.Close()
                streamWriter = Nothing
                memoryStream = Nothing
            End If

            If memoryStream IsNot Nothing Then
                memoryStream.Close()
                memoryStream = Nothing
            End If
        End Try

        Return Encoding.UTF8.GetString(result)
    End Function

    ''' <summary>
    ''' Throws InstallKeyException, with the same message, both for XML that does not fit T and for
    ''' a stamp that fails the check, so callers cannot tell the two cases apart.
    ''' </summary>
    Public Shared Function Deserialize(Of T As {Class, ISecureTransferObject})(ByVal xmlContent As String, ByVal password As String) As T
        Dim serializer As XmlSerializer
        Dim activeLicense As T
        Dim streamReader As StreamReader = Nothing
        Dim memoryStream As MemoryStream = Nothing

        Try
            memoryStream = New MemoryStream(Encoding.UTF8.GetBytes(xmlContent))
            streamReader = New StreamReader(memoryStream)
            serializer = New XmlSerializer(GetType(T))
            Try
                activeLicense = TryCast(serializer.Deserialize(streamReader), T)
            Catch ex As InvalidOperationException
                ' This can be thrown in the event that the specified stream is not valid for the T.
                ' Wrap it with a more expected InstallKeyException just to abstract the XML component.
                Throw New InstallKeyException("Key file data not understood", ex)
            End Try

            ' ALWAYS execute these lines of code on success:
            streamReader.Close()
            streamReader = Nothing
            memoryStream = Nothing

        Finally
            ' These lines of code only execute on exception:
            If streamReader IsNot Nothing Then
                streamReader.Close()
                streamReader = Nothing
                memoryStream = Nothing
            End If

            If memoryStream IsNot Nothing Then
                memoryStream.Close()

            End If
        End Try

        Dim th As New TransferObjectHasher(password)
        If Not th.IsValid(activeLicense) Then
            Throw New InstallKeyException("Key file data not understood")
        End If

        Return activeLicense
    End Function

End Class
