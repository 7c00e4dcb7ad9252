' Surety holds one install's licensing data and converts it to and from XML text protected by a
' password-based hash. Most license settings (customer name, trial state, usage counters,
' versions, validation date) are typed properties stored as entries in SystemPropertyBag, so they
' travel through XML only as bag entries. PropertyBag carries additional caller-defined data, and
' Properties is a list of SuretyProperty records. SerializeSurety passes the object to
' TransferObjectHasher.ApplyHash before writing it. DeserializeSurety parses the XML first and
' then asks a hasher built from the same password to check it.
Imports System.Text
Imports License.Common.Cryptography
Imports License.Common.LicenseKeys
Imports System.IO

Public Class Surety
	Implements ISecureTransferObject

	''' <summary>
	''' Starts every collection empty and every string empty, so an XML round trip or a copy never
	''' meets a null collection.
	''' </summary>
	Public Sub New()
		m_InstallIdentifiers = New List(Of InstallIdentifier)()
		InstallGuid = Guid.Empty
		ValidationCode = String.Empty
		Keyset = String.Empty
		Me.ValidationStatus = EnumValidationStatus.None
		m_PropertyBag = New XmlDictionary(Of String, Object)()
		m_SystemPropertyBag = New XmlDictionary(Of String, Object)()
		m_Properties = New List(Of SuretyProperty)()
	End Sub
	''' <summary>
	''' Copy constructor. The lists and bags are new containers, so adding or removing entries on
	''' the copy leaves the source unchanged, and each SuretyProperty is cloned through its own copy
	''' constructor.
	''' </summary>
	Public Sub New(sourceSurety As Surety)
		If sourceSurety Is Nothing Then
			Throw New ArgumentNullException("sourceSurety")
		End If
		Me.InstallGuid = sourceSurety.InstallGuid
		Me.ValidationCode = sourceSurety.ValidationCode
		m_InstallIdentifiers = New List(Of InstallIdentifier)()
		' InstallIdentifiers is read-only, so the list is created on the line above and then
		' filled rather than assigned.
		Me.InstallIdentifiers.AddRange(sourceSurety.InstallIdentifiers)
		Me.Keyset = sourceSurety.Keyset
		Me.ValidationStatus = sourceSurety.ValidationStatus
		Me.m_PropertyBag = New XmlDictionary(Of String, Object)()
		' Keys and values are added one by one into a fresh bag instead of sharing the source's
		' dictionary.
		For Each kvp As KeyValuePair(Of String, Object) In sourceSurety.PropertyBag
			Me.m_PropertyBag.Add(kvp.Key, kvp.Value)
		Next
		Me.m_SystemPropertyBag = New XmlDictionary(Of String, Object)()
		For Each kvp As KeyValuePair(Of String, Object) In sourceSurety.SystemPropertyBag
			Me.m_SystemPropertyBag.Add(kvp.Key, kvp.Value)
		Next
		m_Properties = New List(Of SuretyProperty)()
		For Each prop As SuretyProperty In sourceSurety.Properties
			Me.Properties.Add(New SuretyProperty(prop))
		Next
	End Sub

#Region "ISecureTransferObject Members"


	''' <summary>
	''' The name of the keyset associated with installguid, this will be used to validate the token.
	''' </summary>
	Public Property Keyset() As String Implements ISecureTransferObject.Keyset
		Get
			Return m_Keyset
		End Get
		Set
			m_Keyset = Value
		End Set
	End Property
	Private m_Keyset As String

	''' <summary>
	''' Identifies the ISecureTransferObject.
	''' </summary>
	Public Property InstallGuid() As Guid
		Get
			Return m_InstallGuid
		End Get
		Set
			m_InstallGuid = Value
		End Set
	End Property
	Private m_InstallGuid As Guid


	''' <summary>
	''' Hash value of the ISecureTransferObject instance.
	''' </summary>
	Public Property ValidationCode() As String Implements ISecureTransferObject.ValidationCode
		Get
			Return m_ValidationCode
		End Get
		Set
			m_ValidationCode = Value
		End Set
	End Property
	Private m_ValidationCode As String

	Public ReadOnly Property InstallIdentifiers() As List(Of InstallIdentifier)
		Get
			Return m_InstallIdentifiers
		End Get
	End Property
	Private m_InstallIdentifiers As List(Of InstallIdentifier)

	Public ReadOnly Property Properties() As List(Of SuretyProperty)
		Get
			Return m_Properties
		End Get
	End Property
	Private m_Properties As List(Of SuretyProperty)

	''' <summary>
	''' Current status of the license.
	''' </summary>
	Public Property ValidationStatus() As EnumValidationStatus
		Get
			Return m_ValidationStatus
		End Get
		Set
			m_ValidationStatus = Value
		End Set
	End Property
	Private m_ValidationStatus As EnumValidationStatus

	''' <summary>
	''' XmlIgnore stops a second copy from being written; the value is serialized only as the
	''' "CustomerName" entry of SystemPropertyBag. A null assignment is stored as an empty string.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()>
	Public Property CustomerName() As String
		Get
			' Returns an empty string when the key is missing, so callers never get Nothing.
			Return If(SystemPropertyBag.ContainsKey("CustomerName"), SystemPropertyBag("CustomerName").ToString(), String.Empty)
		End Get
		Set
			If value Is Nothing Then
				value = String.Empty
			End If
			If (Not SystemPropertyBag.ContainsKey("CustomerName")) Then
				SystemPropertyBag.Add("CustomerName", value)
			Else
				SystemPropertyBag("CustomerName") = value
			End If
		End Set
	End Property

	''' <summary>
	''' Defaults to 3 when the key is absent. The bag value is read with Convert.ToInt32 in
	''' invariant culture, so both a stored Integer and a text value such as "5" come back as 5.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()>
	Public Property MinMatches() As Integer
		Get
			Return If(SystemPropertyBag.ContainsKey("MinMatches"), Convert.ToInt32(SystemPropertyBag("MinMatches"), System.Globalization.CultureInfo.InvariantCulture), 3)
		End Get
		Set
			If (Not SystemPropertyBag.ContainsKey("MinMatches")) Then
				SystemPropertyBag.Add("MinMatches", value)
			Else
				SystemPropertyBag("MinMatches") = value
			End If
		End Set
	End Property
	''' <summary>
	''' A missing key reads as DateTime.MaxValue, so an unset expiry date compares as later than any
	''' real date.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()>
	Public Property TrialExpires() As DateTime
		Get
			Return If(SystemPropertyBag.ContainsKey("TrialExpires"), Convert.ToDateTime(SystemPropertyBag("TrialExpires"), System.Globalization.CultureInfo.InvariantCulture), DateTime.MaxValue)
		End Get
		Set
			If (Not SystemPropertyBag.ContainsKey("TrialExpires")) Then
				SystemPropertyBag.Add("TrialExpires", value)
			Else
				SystemPropertyBag("TrialExpires") = value
			End If
		End Set
	End Property
	''' <summary>
	''' Reads as False until the key has been set.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()>
	Public Property IsTrial() As Boolean
		Get
			Return If(SystemPropertyBag.ContainsKey("IsTrial"), Convert.ToBoolean(SystemPropertyBag("IsTrial"), System.Globalization.CultureInfo.InvariantCulture), False)
		End Get
		Set
			If (Not SystemPropertyBag.ContainsKey("IsTrial")) Then
				SystemPropertyBag.Add("IsTrial", value)
			Else
				SystemPropertyBag("IsTrial") = value
			End If
		End Set
	End Property
	''' <summary>
	''' Missing key reads as 0, the same as a counter that was never incremented.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()>
	Public Property UsageCount() As Integer
		Get
			Return If(SystemPropertyBag.ContainsKey("UsageCount"), Convert.ToInt32(SystemPropertyBag("UsageCount"), System.Globalization.CultureInfo.InvariantCulture), 0)
		End Get
		Set
			If (Not SystemPropertyBag.ContainsKey("UsageCount")) Then
				SystemPropertyBag.Add("UsageCount", value)
			Else
				SystemPropertyBag("UsageCount") = value
			End If
		End Set
	End Property
	''' <summary>
	''' Missing key reads as 0.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()>
	Public Property ViolationLimit() As Integer
		Get
			Return If(SystemPropertyBag.ContainsKey("ViolationLimit"), Convert.ToInt32(SystemPropertyBag("ViolationLimit"), System.Globalization.CultureInfo.InvariantCulture), 0)
		End Get
		Set
			If (Not SystemPropertyBag.ContainsKey("ViolationLimit")) Then
				SystemPropertyBag.Add("ViolationLimit", value)
			Else
				SystemPropertyBag("ViolationLimit") = value
			End If
		End Set
	End Property
	<System.Xml.Serialization.XmlIgnore()>
	Public Property ClientVersion() As Version
		Get
			Return If(SystemPropertyBag.ContainsKey("ClientVersion"), New Version(SystemPropertyBag("ClientVersion").ToString()), New Version(0, 0, 0, 0))
		End Get
		Set
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If (Not SystemPropertyBag.ContainsKey("ClientVersion")) Then
				SystemPropertyBag.Add("ClientVersion", value.ToString())
			Else
				SystemPropertyBag("ClientVersion") = value.ToString()
			End If
		End Set
	End Property
	<System.Xml.Serialization.XmlIgnore()>
	Public Property ServerVersion() As Version
		Get
			Return If(SystemPropertyBag.ContainsKey("ServerVersion"), New Version(SystemPropertyBag("ServerVersion").ToString()), New Version(0, 0, 0, 0))
		End Get
		Set
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			If (Not SystemPropertyBag.ContainsKey("ServerVersion")) Then
				SystemPropertyBag.Add("ServerVersion", value.ToString())
			Else
				SystemPropertyBag("ServerVersion") = value.ToString()
			End If
		End Set
	End Property
	''' <summary>
	''' SpecifyKind only relabels the parsed date as UTC without shifting its clock value. A missing
	''' key reads as DateTime.MinValue.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()>
	Public Property ValidatedDateUtc() As DateTime
		Get
			Return If(SystemPropertyBag.ContainsKey("ValidatedDateUtc"), DateTime.SpecifyKind(Convert.ToDateTime(SystemPropertyBag("ValidatedDateUtc"), System.Globalization.CultureInfo.InvariantCulture), DateTimeKind.Utc), DateTime.MinValue)
		End Get
		Set
			If (Not SystemPropertyBag.ContainsKey("ValidatedDateUtc")) Then
				SystemPropertyBag.Add("ValidatedDateUtc", value)
			Else
				SystemPropertyBag("ValidatedDateUtc") = value
			End If
		End Set
	End Property
	''' <summary>
	''' Null is stored as an empty string, and a missing key reads as empty.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()>
	Public Property UsageIdentifier() As String
		Get
			Return If(SystemPropertyBag.ContainsKey("UsageIdentifier"), SystemPropertyBag("UsageIdentifier").ToString(), String.Empty)
		End Get
		Set
			If value Is Nothing Then
				value = String.Empty
			End If
			If (Not SystemPropertyBag.ContainsKey("UsageIdentifier")) Then
				SystemPropertyBag.Add("UsageIdentifier", value)
			Else
				SystemPropertyBag("UsageIdentifier") = value
			End If
		End Set
	End Property
	''' <summary>
	''' Attaches additional information to the instance of this ISecureTransferObject
	''' </summary>
	Public Property PropertyBag() As XmlDictionary(Of String, Object)
		Get
			Return m_PropertyBag
		End Get
		Set
			' The setter copies entries into the existing dictionary instead of replacing the
			' field. The field therefore never becomes Nothing, and any code holding the
			' dictionary returned by the getter sees the new contents.
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_PropertyBag.Clear()
			For Each kvp As KeyValuePair(Of String, Object) In value
				m_PropertyBag.Add(kvp.Key, kvp.Value)
			Next
		End Set
	End Property
	Private m_PropertyBag As XmlDictionary(Of String, Object)

	''' <summary>
	''' Backing store for all the typed properties above. Assigning a new bag clears it and copies
	''' the new entries in, so it replaces every typed value at once.
	''' </summary>
	Public Property SystemPropertyBag() As XmlDictionary(Of String, Object)
		Get
			Return m_SystemPropertyBag
		End Get
		Set
			If value Is Nothing Then
				Throw New ArgumentNullException("value")
			End If
			m_SystemPropertyBag.Clear()
			For Each kvp As KeyValuePair(Of String, Object) In value
				m_SystemPropertyBag.Add(kvp.Key, kvp.Value)
			Next
		End Set
	End Property
	Private m_SystemPropertyBag As XmlDictionary(Of String, Object)

#End Region

	''' <summary>
	''' The hash is applied before serialization, so whatever ApplyHash changes on the object ends
	''' up in the XML. Encoding.UTF8 makes the writer emit its byte-order-mark preamble, so the
	''' decoded string begins with the U+FEFF character.
	''' </summary>
	Public Shared Function SerializeSurety(surety As Surety, password As String) As String
		Dim transferHash As New TransferObjectHasher(password)
		transferHash.ApplyHash(surety)

		Dim ms As MemoryStream = Nothing
		Dim sw As StreamWriter = Nothing
		Dim buffer As Byte() = Nothing
		Try
			ms = New MemoryStream()
			sw = New StreamWriter(ms, System.Text.Encoding.UTF8)
			Dim xs As New System.Xml.Serialization.XmlSerializer(surety.[GetType]())
			xs.Serialize(sw, surety)
			' Flush pushes characters buffered in the StreamWriter into the MemoryStream. Without
			' it, ToArray could return incomplete XML.
			sw.Flush()

			buffer = ms.ToArray()
			' Closing the writer also closes the MemoryStream under it, so both variables are
			' cleared and the Finally block does not close them again.
			sw.Close()
			sw = Nothing
			ms = Nothing
		Finally
			' Reached with non-null variables only when an exception happened before the normal
			' close above.
			If sw IsNot Nothing Then
				sw.Close()
				sw = Nothing
				ms = Nothing
			End If
			If ms IsNot Nothing Then
				ms.Close()
				ms = Nothing
			End If
		End Try
		Return System.Text.Encoding.UTF8.GetString(buffer)
	End Function

	''' <summary>
	''' Throws InstallKeyException with the same message whether the XML cannot be parsed or the
	''' hash check fails, so callers cannot tell the two cases apart.
	''' </summary>
	Public Shared Function DeserializeSurety(suretyXml As String, password As String) As Surety
		Dim ms As MemoryStream = Nothing
		Dim sr As StreamReader = Nothing

		Dim xs As System.Xml.Serialization.XmlSerializer
		Dim theSurety As Surety = Nothing
		Try
			ms = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(suretyXml))
			sr = New StreamReader(ms)
			xs = New System.Xml.Serialization.XmlSerializer(GetType(Surety))
			Try
				' XmlSerializer reports malformed or mismatched XML as InvalidOperationException,
				' and that is translated into the domain exception here.
				theSurety = TryCast(xs.Deserialize(sr), Surety)
			Catch ex As InvalidOperationException
				Throw New InstallKeyException("Surety file is not a valid surety file.", ex)
			End Try
			sr.Close()
			sr = Nothing
			ms = Nothing

		Finally
			If sr IsNot Nothing Then
				sr.Close()
				sr = Nothing
				ms = Nothing
			End If
			If ms IsNot Nothing Then
				ms.Close()
			End If
		End Try

		' Runs only after the streams are closed. It uses the password given to this call, which
		' must match the one used in SerializeSurety for the check to pass.
		Dim hasher As New TransferObjectHasher(password)

		If hasher.IsValid(theSurety) = False Then
			Throw New InstallKeyException("Surety file is not a valid surety file.")
		End If

		Return theSurety
	End Function

End Class
