Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Globalization

Imports License.Common

Namespace Validation
''' <summary>
''' Signs and checks a surety by hashing its serialized XML, with one element left out, and
''' encrypting that hash with the key given at construction.
''' </summary>
Friend Class SuretyValidator

#Region "Fields"

  Private _hashCode As String

#End Region

#Region "Interface"

#Region "Constructor"

  Public Sub New(ByVal hashCode As String)

    _hashCode = hashCode

  End Sub

#End Region

#Region "Compute Hash"

  ''' <summary>
  ''' The element skipped in GetXmlElement must be the one that holds ValidationCode. Otherwise the
  ''' stored code would feed its own hash and checks could never match.
  ''' </summary>
  Public Sub ApplyValidationCode(ByVal surety As Surety)

    ' get the surety string
    Dim suretystring As String = SuretyToString(surety)

    ' load the surety string into a document
    Dim suretydoc As New XmlDocument
    suretydoc.LoadXml(suretystring)

    ' get the data element and its child nodes
    Dim dataelement As String = GetXmlElement( _
     suretydoc.DocumentElement)

    ' create a hasher
    Dim codehasher As New Hasher(EnumHashSize.SHA1)

    ' compute the hash
    surety.ValidationCode = codehasher.ComputeHashWithSalt( _
     dataelement)

    ' create a validationcode crypter
    Dim suretyencrypter As New Crypter(_hashCode, _
     KeysetFactor.KeysetVector)

    ' encrypt the hash
    surety.ValidationCode = suretyencrypter.Encrypt( _
     surety.ValidationCode)

  End Sub

  ''' <summary>
  ''' Joins element names, attribute name/value pairs and text in document order with no separators.
  ''' For example, &lt;a x="1"&gt;b&lt;/a&gt; gives "ax1b". Comments, CDATA and whitespace nodes are
  ''' ignored.
  ''' </summary>
  Private Function GetXmlElement( _
   ByVal element As XmlNode) As String

    ' if this is the validation code skip it
    If element.Name = "S7mQt28Z4u" Then
      Return String.Empty
    End If

    ' string builder for the element
    Dim sb As New StringBuilder

    ' append the element name
    sb.Append(element.Name)

    ' does the element have attributes
    If Not element.Attributes Is Nothing Then

      ' loop through the attributes
      For Each attribute As XmlAttribute In element.Attributes

        ' append the name and value
        sb.Append(attribute.Name)
        sb.Append(attribute.Value)

      Next

    End If

    ' does the element have child nodes
    If element.ChildNodes.Count > 0 Then

      ' loop through the child nodes
      For Each childnode As XmlNode In element.ChildNodes

        ' child node an element?
        If TypeOf childnode Is XmlElement Then

          ' append all of the child node data
          sb.Append(GetXmlElement(childnode))

        End If

        ' child node a text node?
        If TypeOf childnode Is XmlText Then

          ' append the text
          sb.Append(childnode.Value)

        End If

      Next

    End If

    ' return the string value
    Return sb.ToString

  End Function

  Public Function IsValidationCodeValid( _
   ByVal surety As Surety) As Boolean

    ' get the surety string
    Dim suretystring As String = SuretyToString(surety)

    ' load the surety string into a document
    Dim suretydoc As New XmlDocument
    suretydoc.LoadXml(suretystring)

    ' get the data element and its child nodes
    Dim dataelement As String = GetXmlElement( _
     suretydoc.DocumentElement)

    ' create a hasher
    Dim surityhash As New Hasher(EnumHashSize.SHA1)

    ' create a hash decrypter
    Dim suretyencrypter As New Crypter(_hashCode, _
     KeysetFactor.KeysetVector)

    ' A CryptographicException from decrypting reports the code as invalid. Any other exception
    ' still propagates.
    Try

      ' get the result
      Return surityhash.IsHashWithSaltMatch(dataelement, _
       suretyencrypter.Decrypt(surety.ValidationCode))

    Catch ex As CryptographicException

      ' an error return false
      Return False

    End Try

  End Function

  ''' <summary>
  ''' Serializes with the runtime type, so signing and checking the same surety produce the same XML
  ''' to hash.
  ''' </summary>
  Private Function SuretyToString( _
   ByVal surety As Surety) As String

    ' create a string builder
    Dim sb As New StringBuilder

    ' set up a writer for the serializer
    Dim writer As TextWriter = New StringWriter(sb, _
     CultureInfo.InvariantCulture)
    Using (writer)

      ' setup the serializer
      Dim xmlserializer As New XmlSerializer( _
       surety.GetType)

      ' serialize the surety
      xmlserializer.Serialize(writer, surety)

      ' flush the methods
      writer.Flush()

    End Using

    ' return the serialized string
    Return sb.ToString

  End Function

#End Region

#End Region

End Class
End Namespace
