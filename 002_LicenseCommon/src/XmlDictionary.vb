Imports System.Globalization
Imports System.Threading
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

''' <summary>
''' Represents a collection of keys and values.
''' </summary>
''' <typeparam name="TKey">The type of the keys in the dictionary.</typeparam>
''' <typeparam name="TValue">The type of the values in the dictionary.</typeparam>
<Serializable()> Public Class XmlDictionary(Of TKey, TValue)
	Inherits Dictionary(Of TKey, TValue)
	Implements IXmlSerializable

#Region "Constructors"

	''' <summary>
	''' Initializes a new instance of the Dictionary<TKey,TValue> class that is empty, has the default initial capacity, and uses the default equality comparer for the key type.
	''' </summary>
	Public Sub New()
		' Setup runs in every constructor, because the read and write delegates, the
		' serializers and the culture are set only there.
		MyBase.New()
		Setup()
	End Sub

	''' <summary>
	''' Initializes a new instance of the Dictionary<TKey,TValue> class that contains elements copied from the specified IDictionary and uses the default equality comparer for the key type.
	''' </summary>
	''' <param name="dictionary">The IDictionary to copy elements from.</param>
	Public Sub New(ByVal dictionary As IDictionary(Of TKey, TValue))
		MyBase.New(dictionary)
		Setup()
	End Sub

	''' <summary>
	''' Initializes a new instance of the Dictionary<TKey,TValue> class that is empty, has the default initial capacity, and uses the specified key comparer.
	''' </summary>
	''' <remarks>
	''' When you create a Dictionary<TKey,TValue>, using the constructor creates an EqualityComparer<T> for the key type by calling EqualityComparer<T>.Default. You can use a constructor that can specify the comparer to use, if needed.
	''' If the key type of the Dictionary<TKey,TValue> is a string or an Enumeration, you can also consider using the IEqualityComparer for String or Enumeration.
	''' </remarks>
	Public Sub New(ByVal comparer As IEqualityComparer(Of TKey))
		MyBase.New(comparer)
		Setup()
	End Sub

	''' <summary>
	''' Initializes a new instance of the Dictionary<TKey,TValue> class that is empty, has the specified initial capacity, and uses the default equality comparer for the key type.
	''' </summary>
	''' <param name="capacity">The initial number of elements that the Dictionary<TKey,TValue> can contain.</param>
	Public Sub New(ByVal capacity As Integer)
		MyBase.New(capacity)
		Setup()
	End Sub

	''' <summary>
	''' Initializes a new instance of the Dictionary<TKey,TValue> class that contains elements copied from the specified IDictionary and uses the specified key comparer.
	''' </summary>
	''' <param name="dictionary">The IDictionary to copy elements from.</param>
	''' <param name="comparer">The IEqualityComparer implementation to use when comparing keys, or null to use the default EqualityComparer for the type of the key.</param>
	''' <remarks>
	''' When you create a Dictionary<TKey,TValue>, using the constructor creates an EqualityComparer<T> for the key type by calling EqualityComparer<T>.Default. You can use a constructor that can specify the comparer to use, if needed.
	''' If the key type of the Dictionary<TKey,TValue> is a string or an Enumeration, you can also consider using the IEqualityComparer for String or Enumeration.
	''' </remarks>
	Public Sub New(ByVal dictionary As IDictionary(Of TKey, TValue), ByVal comparer As IEqualityComparer(Of TKey))
		MyBase.New(dictionary, comparer)
		Setup()
	End Sub

	''' <summary>
	''' Initializes a new instance of the Dictionary<TKey,TValue> class that is empty, has the specified initial capacity, and uses the specified key comparer.
	''' </summary>
	''' <param name="capacity">The initial number of elements that the Dictionary<TKey,TValue> can contain.</param>
	''' <param name="comparer">The IEqualityComparer implementation to use when comparing keys, or null to use the default EqualityComparer for the type of the key.</param>
	''' <remarks>
	''' When you create a Dictionary<TKey,TValue>, using the constructor creates an EqualityComparer<T> for the key type by calling EqualityComparer<T>.Default. You can use a constructor that can specify the comparer to use, if needed.
	''' If the key type of the Dictionary<TKey,TValue> is a string or an Enumeration, you can also consider using the IEqualityComparer for String or Enumeration.
	''' </remarks>
	Public Sub New(ByVal capacity As Integer, ByVal comparer As IEqualityComparer(Of TKey))
		MyBase.New(capacity, comparer)
		Setup()
	End Sub

	''' <summary>
	''' Initializes a new instance of the Dictionary<TKey,TValue> class that is serializable with the specified SerializationInfo and StreamingContext.
	''' </summary>
	''' <param name="info">A SerializationInfo object containing the information required to serialize the Dictionary<TKey,TValue>.</param>
	''' <param name="context">A StreamingContext structure containing the source and destination of the serialized stream associated with the Dictionary(Of TKey, TValue).</param>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' The state restored by the base constructor holds only the dictionary's entries, so
		' Setup must run here as well. Without it, ReadXml and WriteXml would call unset
		' delegates.
		MyBase.New(info, context)
		Setup()
	End Sub
#End Region

#Region "Public Methods"

	''' <summary>
	''' Sets the specified SerializationInfo object with the data needed to serialize the Dictionary<TKey,TValue>.
	''' </summary>
	''' <param name="info">A SerializationInfo object containing the information required to serialize the Dictionary<TKey, TValue>.</param>
	''' <param name="context">A StreamingContext structure containing the source and destination of the serialized stream associated with the Dictionary<TKey,TValue>.</param>
	Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.GetObjectData(info, context)
	End Sub
#End Region

#Region "IXmlSerializable Interface"
	''' <summary>
	''' This method is reserved and should not be used. When implementing the IXmlSerializable interface, you should return null (Nothing in Visual Basic) from this method, and instead, if specifying a custom schema is required, apply the XmlSchemaProviderAttribute to the class.
	''' </summary>
	''' <returns>An XmlSchema that describes the XML representation of the object that is produced by the WriteXml method and consumed by the ReadXml method.</returns>
	Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
		Return Nothing
	End Function

	''' <summary>
	''' Generates an object from its XML representation.
	''' </summary>
	''' <param name="reader">The XmlReader stream from which the object is deserialized.</param>
	Public Sub ReadXml(ByVal reader As XmlReader) Implements IXmlSerializable.ReadXml
		' Clear the existing items
		Clear()

		' Validate the reader
		If reader Is Nothing Then Throw New ArgumentNullException(EngineStrings.XMLDictionaryOperation_ValidateNotNull)

		' If the reader is an empty element, we are done
		If reader.IsEmptyElement Then
			' An empty container leaves the dictionary empty, since Clear has already run.
			reader.Read()
			Exit Sub
		End If

		' Read past the start element
		reader.Read()

		' Read until we reach the end element
		Do While (reader.Name = EngineConstants.XMLDictionaryOperation_ItemElementName)
			' Deserialize property values
			Dim kvp As KeyValuePair(Of TKey, TValue)
			' An item written without content has no end tag, so it is stepped over with Read
			' rather than ReadEndElement. Attribute-only items are usually written this way.
			' The loop stops at the first node not named as an item, which should be the
			' container's end tag. A duplicate key makes the base Add throw partway through,
			' leaving the entries read so far in place.
			If reader.IsEmptyElement Then
				kvp = m_ReadEntry(reader)
				reader.Read()
			Else
				kvp = m_ReadEntry(reader)
				reader.ReadEndElement()
			End If

			' Add it to the items list
			MyBase.Add(kvp.Key, kvp.Value)
		Loop

		' Read past the xml end element
		reader.ReadEndElement()
	End Sub

	''' <summary>
	''' Converts an object into its XML representation.
	''' </summary>
	''' <param name="writer">The XmlWriter stream to which the object is serialized.</param>
	Public Sub WriteXml(ByVal writer As XmlWriter) Implements IXmlSerializable.WriteXml
		' Validate the writer
		If writer Is Nothing Then Throw New ArgumentNullException(EngineStrings.XMLDictionaryOperation_ValidateWriterNotNull)

		' Loop through each property and write each to xml
		For Each kvp As KeyValuePair(Of TKey, TValue) In Me
			' Write the start element
			writer.WriteStartElement(EngineConstants.XMLDictionaryOperation_ItemElementName)

			' Serialize property values
			m_WriteEntry(writer, kvp)

			' Write the end tag for the entry
			writer.WriteEndElement()
		Next
	End Sub

#End Region

#Region "Private Methods"

	Private Sub Setup()
		' Keys and values are converted to and from strings in the invariant culture, so a
		' document reads back the same under any thread's culture
		m_Culture = CultureInfo.InvariantCulture

		' Integer, Double, DateTime, String and every enum implement IConvertible, so these
		' keys fit in an attribute.
		Dim keysAreSerializable As Boolean = False
		Dim keyInterfaces As IList(Of Type) = New List(Of Type)(GetType(TKey).GetInterfaces())
		If keyInterfaces.Contains(GetType(IConvertible)) Then
			keysAreSerializable = True
		End If
		If GetType(TKey) Is GetType(String) Then
			keysAreSerializable = True
		End If

		Dim valuesAreSerializable As Boolean = False
		Dim valueInterfaces As IList(Of Type) = New List(Of Type)(GetType(TValue).GetInterfaces())
		If valueInterfaces.Contains(GetType(IConvertible)) Then
			valuesAreSerializable = True
		End If
		Dim valuesAreStrings As Boolean = False
		If GetType(TValue) Is GetType(String) Then
			' String implements IConvertible too. This reset sends string values to element
			' text instead of an attribute.
			valuesAreSerializable = False
			valuesAreStrings = True
		End If

		' Each instance picks one of four layouts. (1) Key and value are attributes of the
		' item. (2) The key is an attribute and the string value is the item's text. (3) The
		' key is an attribute and the value is an XmlSerializer element inside the item. (4)
		' The key and the value are each wrapped in their own child element. The writer and
		' reader chosen here must stay paired, or documents written by one instance cannot be
		' read by another of the same type.
		If keysAreSerializable Then
			If valuesAreSerializable Then
				m_WriteEntry = AddressOf WriteKeyAndValueAttributes
				m_ReadEntry = AddressOf ReadKeyAndValueAttributes
			ElseIf valuesAreStrings Then
				m_WriteEntry = AddressOf WriteKeyAttributeAndText
				m_ReadEntry = AddressOf ReadKeyAttributeAndText
			Else
				m_WriteEntry = AddressOf WriteKeyAttributeAndValueElement
				m_ReadEntry = AddressOf ReadKeyAttributeAndValueElement

				' Serializers are built once per instance and only for the layouts that use
				' them. The unused fields stay Nothing.
				m_ValueXmlSerializer = New XmlSerializer(GetType(TValue))
			End If
		Else
			' Create the serializers for each type
			m_WriteEntry = AddressOf WriteKeyAndValueElements
			m_ReadEntry = AddressOf ReadKeyAndValueElements

			m_KeyXmlSerializer = New XmlSerializer(GetType(TKey))
			m_ValueXmlSerializer = New XmlSerializer(GetType(TValue))
		End If
	End Sub

	Private Sub WriteKeyAndValueAttributes(ByVal writer As XmlWriter, ByVal kvp As KeyValuePair(Of TKey, TValue))
		' Write attributes for the key and value
		writer.WriteAttributeString(EngineConstants.XMLDictionaryOperation_KeyAttributeName, ToXmlString(kvp.Key))
		writer.WriteAttributeString(EngineConstants.XMLDictionaryOperation_ValueAttributeName, ToXmlString(kvp.Value))
	End Sub

	''' <summary>
	''' Reads both parts from attributes of the current item element without moving the reader.
	''' ReadXml then steps past the item.
	''' </summary>
	Private Function ReadKeyAndValueAttributes(ByVal reader As XmlReader) As KeyValuePair(Of TKey, TValue)
		Dim key As TKey
		Dim value As TValue

		' Deserialize the key
		Dim tempStr As String = reader.GetAttribute(EngineConstants.XMLDictionaryOperation_KeyAttributeName)
		' A string's IConvertible.ToType cannot produce an enum, so enums are parsed by name.
		' That matches the name ToString writes.
		If GetType(TKey).IsEnum Then
			key = DirectCast([Enum].Parse(GetType(TKey), tempStr), TKey)
		Else
			' Parsing uses the invariant culture that the writers use too.
			key = DirectCast(FromXmlString(tempStr, GetType(TKey)), TKey)
		End If

		'Deserialize the value
		tempStr = reader.GetAttribute(EngineConstants.XMLDictionaryOperation_ValueAttributeName)
		If GetType(TValue).IsEnum Then
			value = DirectCast([Enum].Parse(GetType(TValue), tempStr), TValue)
		Else
			value = DirectCast(FromXmlString(tempStr, GetType(TValue)), TValue)
		End If

		' return the keyvaluepair
		Return New KeyValuePair(Of TKey, TValue)(key, value)
	End Function

	Private Sub WriteKeyAttributeAndText(ByVal writer As XmlWriter, ByVal kvp As KeyValuePair(Of TKey, TValue))
		' Write the attribute for the key
		writer.WriteAttributeString(EngineConstants.XMLDictionaryOperation_KeyAttributeName, ToXmlString(kvp.Key))

		' Write the string for the value (which by the way is it's actual value); Nothing writes an empty item
		writer.WriteString(ToXmlString(kvp.Value))
	End Sub

	''' <summary>
	''' ReadString takes the item's text content as the value. An empty string value produces an
	''' empty item, which ReadXml steps over afterwards.
	''' </summary>
	Private Function ReadKeyAttributeAndText(ByVal reader As XmlReader) As KeyValuePair(Of TKey, TValue)
		Dim key As TKey

		' Deserialize the key
		Dim tempStr As String = reader.GetAttribute(EngineConstants.XMLDictionaryOperation_KeyAttributeName)
		If GetType(TKey).IsEnum Then
			key = DirectCast([Enum].Parse(GetType(TKey), tempStr), TKey)
		Else
			key = DirectCast(FromXmlString(tempStr, GetType(TKey)), TKey)
		End If

		' Return the key value pair
		Return New KeyValuePair(Of TKey, TValue)(key, DirectCast(CObj(reader.ReadString()), TValue))
	End Function

	''' <summary>
	''' Writes a key or value in m_Culture, doubles and dates at full precision.
	''' </summary>
	Private Function ToXmlString(ByVal value As Object) As String
		If TypeOf value Is Double Then Return DirectCast(value, Double).ToString("R", m_Culture)
		If TypeOf value Is Single Then Return DirectCast(value, Single).ToString("R", m_Culture)
		If TypeOf value Is Date Then Return DirectCast(value, Date).ToString("o", m_Culture)
		Return Convert.ToString(value, m_Culture)
	End Function

	''' <summary>
	''' Reads what ToXmlString wrote; a date keeps its kind.
	''' </summary>
	Private Function FromXmlString(ByVal text As String, ByVal type As Type) As Object
		If type Is GetType(Date) Then Return Date.Parse(text, m_Culture, DateTimeStyles.RoundtripKind)
		Return DirectCast(text, IConvertible).ToType(type, m_Culture)
	End Function

	Private Sub WriteKeyAttributeAndValueElement(ByVal writer As XmlWriter, ByVal kvp As KeyValuePair(Of TKey, TValue))
		' Write attributes for key
		writer.WriteAttributeString(EngineConstants.XMLDictionaryOperation_KeyAttributeName, ToXmlString(kvp.Key))

		' Serialize value
		m_ValueXmlSerializer.Serialize(writer, kvp.Value)
	End Sub

	''' <summary>
	''' The key attribute must be read before the reader moves. Once the reader is on the
	''' value's root element, the item's attributes are no longer current.
	''' </summary>
	Private Function ReadKeyAttributeAndValueElement(ByVal reader As XmlReader) As KeyValuePair(Of TKey, TValue)
		Dim key As TKey
		Dim value As TValue

		' Deserialize the key
		Dim tempStr As String = reader.GetAttribute(EngineConstants.XMLDictionaryOperation_KeyAttributeName)
		If GetType(TKey).IsEnum Then
			key = DirectCast([Enum].Parse(GetType(TKey), tempStr), TKey)
		Else
			key = DirectCast(FromXmlString(tempStr, GetType(TKey)), TKey)
		End If

		' Move past the key element
		reader.Read()

		' Deserialize the value
		value = DirectCast(m_ValueXmlSerializer.Deserialize(reader), TValue)

		' return the KeyValuePair
		Return New KeyValuePair(Of TKey, TValue)(key, value)
	End Function

	Private Sub WriteKeyAndValueElements(ByVal writer As XmlWriter, ByVal kvp As KeyValuePair(Of TKey, TValue))
		' Serialize key
		writer.WriteStartElement(EngineConstants.XMLDictionaryOperation_KeyElementName)
		m_KeyXmlSerializer.Serialize(writer, kvp.Key)
		writer.WriteEndElement()

		' Serialize value
		writer.WriteStartElement(EngineConstants.XMLDictionaryOperation_ValueElementName)
		m_ValueXmlSerializer.Serialize(writer, kvp.Value)
		writer.WriteEndElement()
	End Sub

	''' <summary>
	''' The first Read leaves the item start tag. Key and value must appear in that order,
	''' matching WriteKeyAndValueElements, because each ReadStartElement checks the element name.
	''' </summary>
	Private Function ReadKeyAndValueElements(ByVal reader As XmlReader) As KeyValuePair(Of TKey, TValue)
		' Move past container
		reader.Read()

		' Deserialize the key
		reader.ReadStartElement(EngineConstants.XMLDictionaryOperation_KeyElementName)
		' The key serializer expects the reader on its own root element, which is why the
		' wrapper was consumed first.
		Dim key As TKey = DirectCast(m_KeyXmlSerializer.Deserialize(reader), TKey)
		reader.ReadEndElement()

		' Deserialize the value
		reader.ReadStartElement(EngineConstants.XMLDictionaryOperation_ValueElementName)
		Dim value As TValue = DirectCast(m_ValueXmlSerializer.Deserialize(reader), TValue)
		reader.ReadEndElement()

		' return the KeyValuePair
		Return New KeyValuePair(Of TKey, TValue)(key, value)

	End Function

#End Region

#Region "Variables"
	Private m_KeyXmlSerializer As XmlSerializer
	Private m_ValueXmlSerializer As XmlSerializer
	''' <summary>
	''' Delegates are bound once in Setup, so the type checks are not repeated for every entry.
	''' </summary>
	Private m_WriteEntry As WriteEntry
	Private m_ReadEntry As ReadEntry
	''' <summary>
	''' The invariant culture, whatever the culture of the thread that writes or reads.
	''' </summary>
	Private m_Culture As CultureInfo

#End Region

#Region "Delegates"
	Private Delegate Sub WriteEntry(ByVal writer As XmlWriter, ByVal kvp As KeyValuePair(Of TKey, TValue))
	Private Delegate Function ReadEntry(ByVal reader As XmlReader) As KeyValuePair(Of TKey, TValue)
#End Region

End Class
