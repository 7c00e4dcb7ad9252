' Gates licensed use on a locally stored, password-protected surety that lists hashed machine
' identifiers. The constructor checks the keyset name and password against the two halves of a
' validation code and proves that the password decrypts the factor. Every later step then reuses
' these locked values. GetUnvalidatedSurety builds a fresh request from an install key and the
' identifiers collected now, and ValidateAgainstServer sends it through a transfer client built
' from either a URI or a binding/endpoint pair. An Ok reply is persisted through
' ApplyValidatedSurety, and IsValidated later reloads that record and counts identifier matches.
' Storage goes through an ISuretyStorage, a new file storage by default, and can wrap the XML in
' one encrypted element.
Option Explicit On
Option Strict On

Imports License.Common

Imports System.ServiceModel
Imports System.Xml
Imports System.IO
Imports System.Reflection.Assembly

Imports System.Text

Namespace License.ClientSide
Public Class ClientSideValidator

#Region "Constructors"

	''' <summary>
	''' The validation code is split at Length \ 2: the part before it is checked against the
	''' password and the rest against the keyset name. For length 10 the password gets chars 0–4 and
	''' the keyset chars 5–9; for length 11 the keyset half gets the extra char (5–10). The locked
	''' fields are set only after all three checks pass.
	''' </summary>
	Public Sub New(ByVal keysetName As String, ByVal password As String, ByVal factor As String, ByVal validationCode As String)

		If keysetName Is Nothing Then
			Throw New ArgumentNullException("keysetName")
		End If

		If password Is Nothing Then
			Throw New ArgumentNullException("password")
		End If

		If factor Is Nothing Then
			Throw New ArgumentNullException("factor")
		End If

		If validationCode Is Nothing Then
			Throw New ArgumentNullException("validationCode")
		End If

		' InitializeStorageDefaults must run here so that IdentifierFinders is a filled list
		' before any validation collects identifiers.
		EncryptLocalSurety = False
		SuretyStorage = Nothing
		m_IsValidated = Nothing
		m_SuretyContent = Nothing
		m_IdentifierFinders = Nothing
		m_ServiceUri = Nothing
		m_Binding = Nothing
		m_EndpointAddress = Nothing

		InitializeStorageDefaults()

		m_LockPassword = Nothing
		m_LockFactor = Nothing
		m_Keyset = Nothing

		' Any SystemException from a comparison is rethrown as the same InstallKeyException as a
		' plain mismatch, so callers cannot tell a malformed code from a wrong one.
		Dim h = New Hasher(EnumHashSize.SHA512)
		Dim hashMatches As Boolean

		Try
			hashMatches = h.IsHashWithSaltMatch(keysetName, validationCode.Substring(validationCode.Length \ 2))
		Catch ex As SystemException
			Throw New InstallKeyException("keysetName cannot be validated with the validation code information provided.")
		End Try

		If Not hashMatches Then
			Throw New InstallKeyException("keysetName cannot be validated with the validation code information provided.")
		End If

		Try
			hashMatches = h.IsHashWithSaltMatch(password, validationCode.Substring(0, validationCode.Length \ 2))
		Catch ex As SystemException
			Throw New InstallKeyException("password cannot be validated with the validation code information provided.")
		End Try

		If Not hashMatches Then
			Throw New InstallKeyException("password cannot be validated with the validation code information provided.")
		End If

		' The decrypted value is discarded; the call only proves that the password can decrypt the
		' factor.
		Try
			DecryptWithPasswordFactorToFactor(password, factor)
		Catch ex As SystemException
			Throw New InstallKeyException("password or factor is incorrect.")
		End Try

		m_LockPassword = password
		m_LockFactor = factor
		m_Keyset = keysetName
	End Sub

#End Region

#Region "Encrypted Factor and KeyedFactor"

	''' <summary>
	''' Every caller passes m_LockPassword and m_LockFactor, so the plain factor is never stored but
	''' decrypted again on each use with the fixed KeysetFactor.KeysetVector.
	''' </summary>
	Private Function DecryptWithPasswordFactorToFactor(ByVal a As String, ByVal b As String) As String
		Dim e = New Crypter(a, KeysetFactor.KeysetVector)

		'decrypt the 2nd factor
		Return e.Decrypt(b)
	End Function

#End Region

#Region "Service Address"

	''' <summary>
	''' Nothing clears the URI; a malformed string throws from the Uri constructor before any field
	''' changes.
	''' </summary>
	Public Sub SetServiceAddress(ByVal serviceUrl As String)
		If serviceUrl Is Nothing Then
			m_ServiceUri = Nothing
		Else
			SetServiceAddress(New Uri(serviceUrl))
		End If
	End Sub

	Public Sub SetServiceAddress(ByVal serviceUrl As Uri)
		m_ServiceUri = serviceUrl
	End Sub

	''' <summary>
	''' Both arguments must be set or both Nothing. Passing both as Nothing clears the pair, so
	''' CreateTransferObject falls back to the URI.
	''' </summary>
	Public Sub SetServiceAddress(ByVal binding As System.ServiceModel.Channels.Binding, ByVal endpointAddress As System.ServiceModel.EndpointAddress)
		If binding Is Nothing AndAlso endpointAddress IsNot Nothing Then
			Throw New ArgumentNullException("binding", "If endpointAddress is not null, binding must not be null.")
		End If

		If binding IsNot Nothing AndAlso endpointAddress Is Nothing Then
			Throw New ArgumentNullException("endpointAddress", "If binding is not null, endpointAddress must not be null.")
		End If

		m_Binding = binding
		m_EndpointAddress = endpointAddress
	End Sub

#End Region

	''' <summary>
	''' When no cached content is held, each read restores and deserializes the stored surety again
	''' and pairs it with a freshly decrypted KeysetFactor.
	''' </summary>
	Public ReadOnly Property LocalSuretyContent As SuretyContent
		Get

			If Not IsValidated Then
				Throw New InstallKeyException("Surety has not been validated.")
			End If

			If m_SuretyContent IsNot Nothing Then
				Return m_SuretyContent
			End If

			Dim f As New KeysetFactor(DecryptWithPasswordFactorToFactor(m_LockPassword, m_LockFactor))
			Dim s = Surety.DeserializeSurety(RestoreSurety(), m_LockPassword)
			Dim t As New SuretyContent(s, f)

			Return t
		End Get
	End Property

#Region "Is surety validated before?"

	''' <summary>
	''' Only success is cached. A False result is worked out again on every read, which means
	''' another storage read and another identifier collection. Any exception from storage gives
	''' False, but only InstallKeyException from deserializing does; other exceptions propagate.
	''' </summary>
	Public ReadOnly Property IsValidated() As Boolean
		Get
			If m_IsValidated.HasValue Then
				Return m_IsValidated.Value
			End If

			m_SuretyContent = Nothing

			Dim d As String

			Try
				d = RestoreSurety()
				If d Is Nothing Then
					Return False
				End If
			Catch
				Return False
			End Try

			Dim s As Surety
			Try
				s = Surety.DeserializeSurety(d, m_LockPassword)
			Catch ex As InstallKeyException
				Return False
			End Try

			' The surety carries both the identifiers recorded at validation and how many of them
			' must still be found on this machine.
			Dim matched = DoesMinimumMatch(s.InstallIdentifiers, s.MinMatches)

			If Not matched Then
				Return False
			End If

			m_IsValidated = True

			Return True
		End Get
	End Property

	''' <summary>
	''' Current identifiers come from one composite over all configured finders and are joined to
	''' the stored ones on HashedValue. The join counts pairs: current {A,B,C} against stored
	''' {A,C,D} gives 2, so MinMatches 2 passes and 3 fails, and a hash listed twice on one side
	''' counts twice.
	''' </summary>
	Private Function DoesMinimumMatch(ByVal installIds As List(Of InstallIdentifier), ByVal minMatches As Integer) As Boolean
		Dim l = New CompositeFinders.CompositeIdentifierFinder(IdentifierFinders)
		l.CollectIdentifiers()
		Dim k = l.Identifiers
		Dim i = installIds

		Dim j = (From a In k Join b In i On a.HashedValue Equals b.HashedValue Select a).Count()

		If j >= minMatches Then
			Return True
		Else
			Return False
		End If
	End Function

#End Region

#Region "Does key file match Keyset?"

	''' <summary>
	''' Only InstallKeyException from converting the key means a mismatch; any other exception
	''' propagates to the caller.
	''' </summary>
	Public Function DoesKeyMatchKeyset(ByVal sureKey As String) As Boolean
		Dim k = New KeysetFactor(DecryptWithPasswordFactorToFactor(m_LockPassword, m_LockFactor))

		Try
			Call k.ConvertFromInstallKey(sureKey)
		Catch ex As InstallKeyException
			Return False
		End Try

		Return True
	End Function

#End Region

#Region "ValidateAgainstServer"

	Public Function ValidateAgainstServer(ByVal sureKey As String) As EnumValidateResult
		Dim d = New Dictionary(Of String, Object)
		Return ValidateAgainstServer(sureKey, d)
	End Function

	Public Function ValidateAgainstServer(ByVal sureKey As String, ByVal propertyBag As IDictionary(Of String, Object)) As EnumValidateResult
		Dim j = CreateTransferObject(Of Surety)()
		Return ValidateAgainstServerInternal(sureKey, j, propertyBag)
	End Function

	''' <summary>
	''' A binding/endpoint pair wins even when a URI is also set; the URI is used only when no pair
	''' is set. With neither set, InvalidOperationException is thrown.
	''' </summary>
	Private Function CreateTransferObject(Of T As {ISecureTransferObject, Class})() As ServiceTransport.TransferClient(Of T)

		If m_ServiceUri IsNot Nothing AndAlso m_Binding Is Nothing AndAlso m_EndpointAddress Is Nothing Then
			Return New ServiceTransport.TransferClient(Of T)(m_ServiceUri)
		End If

		If m_Binding IsNot Nothing AndAlso m_EndpointAddress IsNot Nothing Then
			Return New ServiceTransport.TransferClient(Of T)(m_Binding, m_EndpointAddress)
		End If

		Throw New InvalidOperationException("ServiceAddress has not been set.")
	End Function

	''' <summary>
	''' The cache is cleared before anything else, so the next IsValidated read checks storage again
	''' even if this call throws. The key is checked locally before any network call is made.
	''' </summary>
	Private Function ValidateAgainstServerInternal(ByVal sureKey As String, ByVal transferObject As ServiceTransport.TransferClient(Of Surety), ByVal propertyBag As IDictionary(Of String, Object)) As EnumValidateResult
		' Locally validated again.
		m_IsValidated = Nothing

		If Not DoesKeyMatchKeyset(sureKey) Then
			Return EnumValidateResult.InvalidKey
		End If

		Dim g As String

		g = GetUnvalidatedSureyInternal(sureKey, propertyBag)

		Dim r = New ValidatorRequest()
		r.RequestName = "Validate"
		r.RequestContent = g
		Dim q As ValidatorResponse = transferObject.ValidateRequest(r)

		' ResponseResult is parsed by name, so an unknown name throws ArgumentException from
		' Enum.Parse.
		Select Case DirectCast([Enum].Parse(GetType(EnumValidateAgainstServerResult), q.ResponseResult), EnumValidateAgainstServerResult)
			Case EnumValidateAgainstServerResult.IncompleteRequest
				Throw New InstallKeyException("ValidateAgainstServer request is incomplete.")
			Case EnumValidateAgainstServerResult.Failed
				Throw New InstallKeyException("ServerSideException: " + q.ResponseContent)
			Case EnumValidateAgainstServerResult.InvalidKey
				Return EnumValidateResult.InvalidKey
			Case EnumValidateAgainstServerResult.Revoked
				' The stored surety is overwritten with an empty string; with encryption off a
				' later restore returns Nothing and IsValidated gives False.
				If RestoreSurety() IsNot Nothing Then
					PersistSurety(String.Empty)
				End If

				Return EnumValidateResult.Revoked
			Case EnumValidateAgainstServerResult.ServerSuretyRevision
				Return EnumValidateResult.ServerSuretyRevision
			Case EnumValidateAgainstServerResult.ServerVersionMissmatch
				' EnumValidateAgainstServerResult.ServerVersionMissmatch is returned
				' as EnumValidateResult.ServerVersionMismatch.
				Return EnumValidateResult.ServerVersionMismatch
			Case EnumValidateAgainstServerResult.InstallKeyExpired
				Throw New InstallKeyException("InstallKeyExpired")
			' This case has an empty body, so the Select ends and control reaches
			' ApplyValidatedSurety below.
			Case EnumValidateAgainstServerResult.Ok
				'Fall through
			Case Else
				Throw New NotImplementedException()
		End Select

		' Reached only for Ok; every other result has already returned or thrown.
		ApplyValidatedSurety(q.ResponseContent)

		Return EnumValidateResult.Ok
	End Function

	''' <summary>
	''' Any status other than Account_Activated or Ok throws NotImplementedException. m_IsValidated
	''' is not set here, so the next IsValidated read checks the newly persisted surety against this
	''' machine.
	''' </summary>
	Public Sub ApplyValidatedSurety(ByVal suretyXml As String)
		Dim f = Surety.DeserializeSurety(suretyXml, m_LockPassword)

		' The client always sends Account_Activated. A response still carrying it is rejected, so
		' only a surety the server marked Ok is persisted.
		Select Case f.ValidationStatus
			Case EnumValidationStatus.Account_Activated
				Throw New InstallKeyException("Surety indicates that it has not been activated.")

			Case EnumValidationStatus.Ok
				PersistSurety(suretyXml)
			Case Else
				Throw New NotImplementedException()
		End Select
	End Sub

	''' <summary>
	''' The cache is cleared before storage is emptied, so IsValidated will not keep returning a
	''' cached True for a removed surety.
	''' </summary>
	Public Sub InvalidateLocalSurtey()
		If Not IsValidated Then
			Throw New InstallKeyException("Surety has not been validated.")
		End If

		m_IsValidated = Nothing

		PersistSurety(String.Empty)
	End Sub

	''' <summary>
	''' The request is built from the stored surety's key while it is still present. Storage is then
	''' emptied before the network call, and the restored text g is kept so it can be put back.
	''' Every result except Ok restores g, so only a confirmed release leaves this machine without a
	''' surety.
	''' </summary>
	Public Function InvalidateUsageAgainstServer() As EnumInvalidateUsageResult
		If Not IsValidated Then
			Throw New InstallKeyException("Local Surety has not been validated yet.")
		End If

		Dim t = CreateTransferObject(Of Surety)()

		Dim r = New ValidatorRequest()
		r.RequestName = "InvalidateUsage"
		r.RequestContent = GetUnvalidatedSurety(LocalSuretyContent.SureKeyValue)

		Dim g As String
		Dim q As ValidatorResponse = Nothing
		Dim e As EnumInvalidateUsageAgainstServerResult

		g = RestoreSurety()

		Try
			m_IsValidated = Nothing
			PersistSurety(String.Empty)

			q = t.ValidateRequest(r)
			e = DirectCast([Enum].Parse(GetType(EnumInvalidateUsageAgainstServerResult), q.ResponseResult), EnumInvalidateUsageAgainstServerResult)
		Catch
			' If restoring fails, that error is swallowed so the bare Throw rethrows the original
			' network or parse exception.
			Try
				PersistSurety(g)
			Catch
				' Do nothing
			End Try

			Throw
		End Try

		Select Case e
			Case EnumInvalidateUsageAgainstServerResult.InstallKeyRecalled
				PersistSurety(g)
				Throw New InstallKeyException(q.ResponseContent)
			Case EnumInvalidateUsageAgainstServerResult.Ok
				Return EnumInvalidateUsageResult.Ok
			Case EnumInvalidateUsageAgainstServerResult.UndecipherableSuretyPresent
				PersistSurety(g)
				Return EnumInvalidateUsageResult.UndecipherableSuretyPresent
			Case EnumInvalidateUsageAgainstServerResult.InstallKeyAlreadyInUsage
				PersistSurety(g)
				Return EnumInvalidateUsageResult.InstallKeyAlreadyInUsage
			Case Else
				Throw New NotImplementedException(e.ToString())
		End Select

	End Function

	''' <summary>
	''' Unlike the two-argument overload, this one skips DoesKeyMatchKeyset, so a key that doesn't
	''' match surfaces as whatever ConvertFromInstallKey throws.
	''' </summary>
	Public Function GetUnvalidatedSurety(ByVal sureKey As String) As String
		Dim d = New Dictionary(Of String, Object)
		Return GetUnvalidatedSureyInternal(sureKey, d)
	End Function

	Public Function GetUnvalidatedSurety(ByVal sureKey As String, ByVal propertyBag As IDictionary(Of String, Object)) As String
		If Not DoesKeyMatchKeyset(sureKey) Then
			Throw New InstallKeyException("The key file does not match the Keyset used to lock this instance of validator.")
		End If

		Return GetUnvalidatedSureyInternal(sureKey, propertyBag)
	End Function

	''' <summary>
	''' The surety is built from scratch with status Account_Activated and ServerVersion 0.0.0.0. It
	''' is serialized with the lock password, the same one ApplyValidatedSurety and IsValidated use
	''' to read the reply.
	''' </summary>
	Private Function GetUnvalidatedSureyInternal(ByVal sureKey As String, ByVal propertyBag As IDictionary(Of String, Object)) As String
		Dim f = New KeysetFactor(DecryptWithPasswordFactorToFactor(m_LockPassword, m_LockFactor))

		'When we send unlocked surety contents back to server side, we alway send the a new instance.
		'The new instance is changed in client side, server side don't know what's been changed.
		'If server don't know what's been changed, it won't override any of it's data after it changed
		'any of the cached surety state.
		Dim s = New Surety()
		s.InstallGuid = f.ConvertFromInstallKey(sureKey)
		s.Keyset = m_Keyset
		s.ValidationStatus = EnumValidationStatus.Account_Activated
		' Me.GetType() means a derived class in another assembly reports that assembly's version,
		' not this one's.
		s.ClientVersion = New Version(Me.GetType().Assembly.GetName().Version.ToString())
		s.ServerVersion = New Version(0, 0, 0, 0)

		Dim l As IdentifierFinders.IdentifierFinderBase = New CompositeFinders.CompositeIdentifierFinder(IdentifierFinders)

		l.CollectIdentifiers()

		' A request without identifiers could never meet a later minimum-match check, so it is
		' refused here.
		If l.Identifiers.Count <= 0 Then
			Throw New InstallKeyException("Client side didn't successfully locate any installation identifiers.")
		End If

		s.InstallIdentifiers.AddRange(l.Identifiers)

		For Each j In propertyBag
			s.PropertyBag.Add(j.Key, j.Value)
		Next

		Return Surety.SerializeSurety(s, m_LockPassword)
	End Function

#End Region

#Region "IsTrialExpired"

	''' <summary>
	''' A transfer client is created only for methodologies that use the server, so LocalOnly works
	''' without a service address. The other methodologies throw about the missing address before
	''' the validation check runs.
	''' </summary>
	Public Function IsTrialExpired(ByVal methodology As EnumIsTrialMethodology) As Boolean
		Dim f As ServiceTransport.TransferClient(Of ServerTimeTransferObject) = Nothing

		If methodology <> EnumIsTrialMethodology.LocalOnly Then
			f = CreateTransferObject(Of ServerTimeTransferObject)()
		End If

		Return IsTrialExpiredInternal(methodology, f)
	End Function

	''' <summary>
	''' A surety that is not a trial returns False before any clock is asked.
	''' </summary>
	Private Function IsTrialExpiredInternal(ByVal methodology As EnumIsTrialMethodology, ByVal currentTimeTransferObject As ServiceTransport.TransferClient(Of ServerTimeTransferObject)) As Boolean
		If Not IsValidated Then
			Throw New InstallKeyException("This is only verified after Surety is validated.")
		End If

		' This specific surety should not be treated as Trial.
		If Not LocalSuretyContent.IsTrial Then Return False

		Dim l = New List(Of Clocks.ITimeSource)()
		Dim j As [Exception] = Nothing

		Select Case methodology
			Case EnumIsTrialMethodology.LocalOnly
				l.Add(New SystemTime.SystemClock())
			Case EnumIsTrialMethodology.ServerOnly
				l.Add(New ServerTime.ServerTimeProvider(currentTimeTransferObject, m_Keyset, m_LockPassword))
			Case EnumIsTrialMethodology.ServerThenLocal
				l.Add(New ServerTime.ServerTimeProvider(currentTimeTransferObject, m_Keyset, m_LockPassword))
				l.Add(New SystemTime.SystemClock())
			Case Else
				Throw New NotImplementedException()
		End Select

		' The first clock that returns a time decides the result. A later clock is tried only when
		' an earlier one throws, so for ServerThenLocal the system clock is a
		' fallback for the server.
		For Each clock In l
			Try
				' The time is converted to local time and only its date part is compared. If
				' TrialExpires is day D, any time on D gives False and the first moment of D+1
				' gives True.
				Dim p As DateTime = clock.GetCurrentTime()
				p = p.ToLocalTime()

				If p.Date > LocalSuretyContent.TrialExpires Then
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				' Only the last failure is kept as the inner exception when every clock fails.
				j = ex
			End Try
		Next

		If j IsNot Nothing Then
			Throw New InstallKeyException("Cannont get current time with any of the given methodologies.", j)
		End If

		Throw New InstallKeyException("Cannont get current time with any of the given methodologies.")
	End Function

#End Region

#Region "Find Identifiers"

	''' <summary>
	''' The live list is returned, so callers can add or remove finders. Changes affect both request
	''' building and DoesMinimumMatch, and the two must see the same finders for hashes to match.
	''' </summary>
	Public ReadOnly Property IdentifierFinders() As IList(Of IIdentifierFinder)
		Get
			Return m_IdentifierFinders
		End Get
	End Property

	''' <summary>
	''' Called from the constructor. Clear makes the four defaults replace anything already in the
	''' list, in this order.
	''' </summary>
	Private Sub InitializeStorageDefaults()
		If m_IdentifierFinders Is Nothing Then
			m_IdentifierFinders = New List(Of IIdentifierFinder)()
		End If

		m_IdentifierFinders.Clear()
		m_IdentifierFinders.Add(New WmiQueryFinders.WmiQueryFinder())
		m_IdentifierFinders.Add(New HardwareIdentifiers.FallbackIdentifierFinder())
		m_IdentifierFinders.Add(New WmiIdentifierFinders.WmiIdentifierFinder())
		m_IdentifierFinders.Add(New InstallIdentifiers.InstallIdentifierLoader())
	End Sub

#End Region

#Region "SuretyStorage"

	''' <summary>
	''' When Nothing, a new FileSuretyStorage is created for each restore and persist. Reading
	''' detects the encrypted wrapper whatever EncryptLocalSurety says; the flag only controls
	''' writing.
	''' </summary>
	Public Property SuretyStorage() As ISuretyStorage

	Public Property EncryptLocalSurety() As Boolean

#End Region

#Region "Store Surety"

	Private Function RestoreSurety() As String
		Dim f As ISuretyStorage

		If Me.SuretyStorage IsNot Nothing Then
			f = Me.SuretyStorage
		Else
			f = New FileSuretyStorage()
		End If

		' The storage is initialized with the keyset name on every call before it is read.
		f.Initialize(m_Keyset)

		' Run a restore to check for encrypted surety.
		Return DecryptSuretyStorage(f.RestoreSurety())
	End Function

	Private Sub PersistSurety(ByVal suretyXml As String)
		Dim k As ISuretyStorage

		If Me.SuretyStorage IsNot Nothing Then
			k = Me.SuretyStorage
		Else
			k = New FileSuretyStorage()
		End If

		k.Initialize(m_Keyset)

		' If the stored to disk surety should be encrypted.
		k.PersistSurety(EncryptSuretyBeforeStorage(suretyXml))
	End Sub

	''' <summary>
	''' When the flag is on, the whole XML is encrypted with the lock password and written as the
	''' text of one element named by the SuretyXml label, in UTF-8.
	''' </summary>
	Private Function EncryptSuretyBeforeStorage(ByVal suretyxml As String) As String

		If Not EncryptLocalSurety Then
			Return suretyxml
		End If

		Dim f As New Crypter(m_LockPassword, KeysetFactor.KeysetVector)

		Dim s As MemoryStream = Nothing
		Dim w As StreamWriter = Nothing
		Dim x As XmlWriter = Nothing

		Dim retBytes() As Byte

		Try
			s = New MemoryStream()
			w = New StreamWriter(s, Encoding.UTF8)
			x = XmlWriter.Create(w)

			x.WriteStartDocument()

			' This surety is encrypted. Here is what you do.
			x.WriteStartElement(EnumEncryptedXmlDocumentLabels.SuretyXml.ToString())

			x.WriteString(f.Encrypt(suretyxml))

			x.WriteEndElement()

			x.WriteEndDocument()

			' Both writers are flushed so their buffered text reaches the MemoryStream before
			' ToArray. The success path then closes and clears the references, so the Finally
			' block has nothing left to close.
			x.Flush()
			w.Flush()

			retBytes = s.ToArray()

			x.Close()
			x = Nothing
			w = Nothing
			s = Nothing

		Finally

			If x IsNot Nothing Then
				x.Close()
				x = Nothing
				w = Nothing
				s = Nothing
			End If

			If w IsNot Nothing Then
				w.Close()
				w = Nothing
				s = Nothing
			End If

			If s IsNot Nothing Then
				s.Close()
				s = Nothing
			End If

		End Try

		Return Encoding.UTF8.GetString(retBytes)
	End Function

	''' <summary>
	''' Null or whitespace input returns Nothing, which IsValidated treats as no surety. Only when
	''' the first content element carries the SuretyXml label is its text decrypted; any other XML
	''' is returned unchanged, so unencrypted sureties still load. Text that is not XML makes
	''' XmlReader throw.
	''' </summary>
	Private Function DecryptSuretyStorage(ByVal storedSuretyXml As String) As String
		If String.IsNullOrWhiteSpace(storedSuretyXml) Then
			Return Nothing
		End If

		' this surety is possibly encrypted...
		Dim rapidReader As XmlReader = Nothing
		Dim retval As String = storedSuretyXml
		Dim reader As MemoryStream = Nothing

		Try
			reader = New MemoryStream(Encoding.UTF8.GetBytes(storedSuretyXml))
			rapidReader = XmlReader.Create(reader)

			If rapidReader.MoveToContent() = XmlNodeType.Element _
			   AndAlso rapidReader.Name = EnumEncryptedXmlDocumentLabels.SuretyXml.ToString() Then

				Dim s As New Crypter(m_LockPassword, KeysetFactor.KeysetVector)

				retval = s.Decrypt(rapidReader.ReadElementContentAsString())

			End If

			rapidReader.Close()
			rapidReader = Nothing
			reader = Nothing

		Finally

			If rapidReader IsNot Nothing Then
				rapidReader.Close()
				rapidReader = Nothing
				reader = Nothing
			End If

			If reader IsNot Nothing Then
				reader.Close()
			End If

		End Try

		' Returning here just for the sake of returning using a cleaner finally block.
		Return retval
	End Function

#End Region

#Region "Variables"

	''' <summary>
	''' The three lock values are set together, only at the end of a constructor that passed every
	''' check.
	''' </summary>
	Private m_LockPassword As String ' Keyset Password
	Private m_LockFactor As String ' Keyset Factor
	Private m_Keyset As String ' Keyset Name
	Private m_IdentifierFinders As IList(Of IIdentifierFinder)
	''' <summary>
	''' Nothing means not yet known and must be checked from storage; True is a cached success.
	''' False is never stored.
	''' </summary>
	Private m_IsValidated As Boolean?
	Private m_SuretyContent As SuretyContent
	Private m_ServiceUri As Uri
	Private m_Binding As System.ServiceModel.Channels.Binding
	Private m_EndpointAddress As System.ServiceModel.EndpointAddress

#End Region

End Class
End Namespace
