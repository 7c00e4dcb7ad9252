Imports System.Security.Cryptography
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Tests the shared licence types: signed surety and transfer-object XML, XmlDictionary
''' serialization, key factors, Hasher and Crypter.
''' </summary>
Public Class LicenseCommonTests

  Private Const ExampleFactor As String = "0121045009911300007006010800"

  ''' <summary>
  ''' Fills each kind of surety member, including an identifier, a property-bag entry and a
  ''' property, so that one round trip covers all of them.
  ''' </summary>
  Private Shared Function NewSurety() As Surety
    Dim s As New Surety()
    s.InstallGuid = Guid.NewGuid()
    s.Keyset = "ExampleKeyset"
    s.ValidationStatus = EnumValidationStatus.Account_Activated
    s.CustomerName = "Customer"
    s.TrialExpires = New Date(2030, 1, 2)
    s.InstallIdentifiers.Add(New InstallIdentifier("Machine", "host-1"))
    s.PropertyBag.Add("Seats", 5)
    s.Properties.Add(New SuretyProperty() With {.Name = "Edition", .Value = "Pro"})
    Return s
  End Function

  <Fact>
  Public Sub SuretyRoundTripsAndRejectsAlteredXmlOrOtherPassword()
    Dim original = NewSurety()
    Dim xml = Surety.SerializeSurety(original, "secret")

    Dim back = Surety.DeserializeSurety(xml, "secret")
    Assert.Equal(original.InstallGuid, back.InstallGuid)
    Assert.Equal("Customer", back.CustomerName)
    Assert.Equal(New Date(2030, 1, 2), back.TrialExpires)
    Assert.Equal(5, CInt(back.PropertyBag("Seats")))
    Assert.Equal("Pro", back.Properties(0).Value)
    ' InstallIdentifier keeps a hash of its value, so the test compares HashedValue.
    Assert.Equal(New InstallIdentifier("Machine", "host-1").HashedValue, back.InstallIdentifiers(0).HashedValue)

    ' "Customes" keeps the XML well formed, so this rejection comes from the content check, not
    ' from parsing. A wrong password, or a root element that is not a surety, also gives
    ' InstallKeyException.
    Assert.Throws(Of InstallKeyException)(Function() Surety.DeserializeSurety(xml.Replace("Customer", "Customes"), "secret"))
    Assert.Throws(Of InstallKeyException)(Function() Surety.DeserializeSurety(xml, "other"))
    Assert.Throws(Of InstallKeyException)(Function() Surety.DeserializeSurety("<NotASurety/>", "secret"))
  End Sub

  <Fact>
  Public Sub TransferObjectRoundTripsAndRejectsAlteredXmlOrOtherPassword()
    Dim time As New ServerTimeTransferObject() With {.Keyset = "k", .Value = New Date(2026, 5, 6, 7, 8, 9, DateTimeKind.Utc)}
    Dim xml = TransferObjectHasher.Serialize(time, "secret")

    Assert.Equal(time.Value, TransferObjectHasher.Deserialize(Of ServerTimeTransferObject)(xml, "secret").Value)
    ' The same rule holds for transfer objects: a changed year, another password, or a foreign
    ' root element is refused.
    Assert.Throws(Of InstallKeyException)(Function() TransferObjectHasher.Deserialize(Of ServerTimeTransferObject)(xml.Replace("2026", "2027"), "secret"))
    Assert.Throws(Of InstallKeyException)(Function() TransferObjectHasher.Deserialize(Of ServerTimeTransferObject)(xml, "other"))
    Assert.Throws(Of InstallKeyException)(Function() TransferObjectHasher.Deserialize(Of ServerTimeTransferObject)("<Surety/>", "secret"))
  End Sub

  ''' <summary>
  ''' Serializes with the dictionary's runtime type and reads it back from the produced text.
  ''' </summary>
  Private Shared Function RoundTrip(Of TKey, TValue)(dictionary As XmlDictionary(Of TKey, TValue)) As XmlDictionary(Of TKey, TValue)
    Dim serializer As New XmlSerializer(dictionary.GetType())
    Dim writer As New StringWriter()
    serializer.Serialize(writer, dictionary)
    Return DirectCast(serializer.Deserialize(New StringReader(writer.ToString())), XmlDictionary(Of TKey, TValue))
  End Function

  <Fact>
  Public Sub XmlDictionaryRoundTripsInEachLayout()
    ' Each dictionary uses different key and value types, from enums and Guids to mixed Object
    ' values, to cover each layout.
    Dim attributes As New XmlDictionary(Of EnumValidateResult, Integer)() From {{EnumValidateResult.Revoked, 4}, {EnumValidateResult.Ok, 1}}
    Assert.Equal(attributes, RoundTrip(attributes))

    Dim texts As New XmlDictionary(Of Integer, String)() From {{1, "one"}, {2, ""}}
    Assert.Equal(texts, RoundTrip(texts))

    Dim objects As New XmlDictionary(Of String, Object)() From {{"a", "text"}, {"b", 3}, {"c", True}}
    Assert.Equal(objects, RoundTrip(objects))

    Dim elements As New XmlDictionary(Of Guid, Date)()
    elements.Add(Guid.NewGuid(), New Date(2020, 2, 3))
    Assert.Equal(elements, RoundTrip(elements))

    Assert.Empty(RoundTrip(New XmlDictionary(Of String, String)()))
    ' A Nothing value reads back as an empty string, not as Nothing.
    Assert.Equal("", RoundTrip(New XmlDictionary(Of String, String)() From {{"a", Nothing}})("a"))

    ' written under one culture, read under another, at full precision
    Dim numbers As New XmlDictionary(Of Double, Date)() From {{0.1 + 0.2, New Date(2020, 2, 3, 4, 5, 6, 789)}}
    ' de-DE writes numbers with a decimal comma, so equality after reading under en-US shows that
    ' culture-independent formatting is used. 0.1 + 0.2 is not exactly 0.3, so any lost digit, or
    ' the 789 milliseconds, would break the equality.
    Dim serializer As New XmlSerializer(numbers.GetType()), xml As New StringWriter()
    Dim culture = Threading.Thread.CurrentThread.CurrentCulture
    Try
      Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
      serializer.Serialize(xml, numbers)
      Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
      Assert.Equal(numbers, DirectCast(serializer.Deserialize(New StringReader(xml.ToString())), XmlDictionary(Of Double, Date)))
    Finally
      ' Restoring the culture keeps later tests from running under en-US.
      Threading.Thread.CurrentThread.CurrentCulture = culture
    End Try
  End Sub

  <Fact>
  Public Sub ProductKeyRoundTripsAndKeysThatDoNotFitAreRejected()
    Dim factor As New KeysetFactor(ExampleFactor)
    Dim installGuid = Guid.NewGuid()
    Dim key = factor.ConvertToInstallKey(installGuid)

    ' A key is six groups of five uppercase letters or digits joined by hyphens, and decoding
    ' accepts it in lower case.
    Assert.Matches("^([A-Z0-9]{5}-){5}[A-Z0-9]{5}$", key)
    Assert.Equal(installGuid, factor.ConvertFromInstallKey(key.ToLowerInvariant()))

    ' another keyset's factor, a changed letter, a short key
    Assert.Throws(Of InstallKeyException)(Function() New KeysetFactor("0050030106000901120102001000").ConvertFromInstallKey(key))
    ' Puts C where the fourth character is B, and B otherwise, so exactly one character always
    ' differs.
    Dim changed = key.Substring(0, 3) & If(key(3) = "B"c, "C", "B") & key.Substring(4)
    Assert.Throws(Of InstallKeyException)(Function() factor.ConvertFromInstallKey(changed))
    Assert.Throws(Of InstallKeyException)(Function() factor.ConvertFromInstallKey("BCDFG-HJKLN"))
    ' A 12-digit factor, shorter than the 28-digit ones above, is refused with ArgumentException.
    Assert.Throws(Of ArgumentException)(Function() New KeysetFactor("012104500991"))
  End Sub

  <Fact>
  Public Sub HasherSaltsItsHashesAndFoldsToFourDigits()
    Dim hasher As New Hasher(EnumHashSize.SHA512)
    Dim first = hasher.ComputeHashWithSalt("text")
    ' A random salt makes two hashes of the same text differ, yet both still match it. Matching is
    ' case-sensitive and depends on the hash size, and a salted hash that is not Base64 throws
    ' FormatException.
    Assert.NotEqual(first, hasher.ComputeHashWithSalt("text"))
    Assert.True(hasher.IsHashWithSaltMatch("text", first))
    Assert.False(hasher.IsHashWithSaltMatch("Text", first))
    Assert.False(New Hasher(EnumHashSize.SHA256).IsHashWithSaltMatch("text", first))
    Assert.Throws(Of FormatException)(Function() hasher.IsHashWithSaltMatch("text", "not base64!"))

    For Each value In {"a", "b", "0101", String.Empty}
      Dim folded = New Hasher(EnumHashSize.FOLD16).ComputeHashToBytes(value)
      ' FOLD16 is unsalted and repeatable, and the decimal digits of its bytes always total four
      ' characters, the empty string included. FOLD32 gives four bytes.
      Assert.Equal(4, String.Concat(folded.Select(Function(b) b.ToString("D1"))).Length)
      Assert.Equal(folded, New Hasher(EnumHashSize.FOLD16).ComputeHashToBytes(value))
    Next
    Assert.Equal(4, New Hasher(EnumHashSize.FOLD32).ComputeHashToBytes("a").Count)
  End Sub

  <Fact>
  Public Sub CrypterRejectsOtherPasswordsAndDamagedText()
    Dim crypter As New Crypter("secret", KeysetFactor.KeysetVector)
    Dim sealed = crypter.Encrypt("plain text")
    Assert.Equal("plain text", crypter.Decrypt(sealed))

    ' Unlike Hasher, Crypter reports every bad input as CryptographicException: another password,
    ' a changed first character, text that is not Base64, or an empty string.
    Assert.Throws(Of CryptographicException)(Function() New Crypter("other", KeysetFactor.KeysetVector).Decrypt(sealed))
    Dim damaged = If(sealed(0) = "A"c, "B", "A") & sealed.Substring(1)
    Assert.Throws(Of CryptographicException)(Function() crypter.Decrypt(damaged))
    Assert.Throws(Of CryptographicException)(Function() crypter.Decrypt("%%%"))
    Assert.Throws(Of CryptographicException)(Function() crypter.Decrypt(String.Empty))
  End Sub

End Class
