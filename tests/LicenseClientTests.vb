Imports System.IO
Imports System.ServiceModel

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests share one TestServers fixture whose Answers object each scripted test rewrites, and one
''' test changes the process's current directory, which is why the assembly attribute above turns
''' off parallel test runs.
''' </summary>
Public Class LicenseClientTests
  Implements IClassFixture(Of TestServers)

  ''' <summary>
  ''' xUnit creates a single TestServers for the whole class and passes the same instance to every
  ''' test's constructor.
  ''' </summary>
  Private ReadOnly _servers As TestServers

  Public Sub New(servers As TestServers)
    _servers = servers
    ' xUnit builds a new instance for each test, so this runs before every test. It keeps the
    ' "Other" name set by AnswerToAnotherRequestIsRejected from reaching later tests that use the
    ' Scripted server. Result is not reset, because each test that uses Scripted sets it first.
    _servers.Answers.ResponseName = Nothing
  End Sub

  Private Shared Function NewValidator(Optional storageFile As String = Nothing) As ClientSideValidator
    Dim validator As New ClientSideValidator(TestServers.KeysetName, TestServers.Password, TestServers.Factor, TestServers.ValidationCode)
    validator.IdentifierFinders.Clear()
    validator.IdentifierFinders.Add(New MachineNameFinder())
    validator.SuretyStorage = New FileSuretyStorage(If(storageFile, Path.GetTempFileName()))
    Return validator
  End Function

  <Fact>
  Public Sub ConstructorChecksKeysetNamePasswordAndFactor()
    Assert.NotNull(NewValidator())

    Dim wrongName = Assert.Throws(Of InstallKeyException)(Function() New ClientSideValidator("Other", TestServers.Password, TestServers.Factor, TestServers.ValidationCode))
    Assert.StartsWith("keysetName", wrongName.Message)
    Dim wrongPassword = Assert.Throws(Of InstallKeyException)(Function() New ClientSideValidator(TestServers.KeysetName, "other", TestServers.Factor, TestServers.ValidationCode))
    Assert.StartsWith("password cannot", wrongPassword.Message)
    Dim wrongFactor = Assert.Throws(Of InstallKeyException)(Function() New ClientSideValidator(TestServers.KeysetName, TestServers.Password, "not a factor", TestServers.ValidationCode))
    Assert.StartsWith("password or factor", wrongFactor.Message)
    Assert.Throws(Of InstallKeyException)(Function() New ClientSideValidator(TestServers.KeysetName, TestServers.Password, TestServers.Factor, "no code"))
  End Sub

  <Fact>
  Public Sub KeysMatchOnlyTheirOwnKeyset()
    Dim validator = NewValidator()
    Assert.True(validator.DoesKeyMatchKeyset(TestServers.NewKey()))
    ' A key built from a different factor, or a short two-group string, must not match the
    ' fixture's keyset.
    Assert.False(validator.DoesKeyMatchKeyset(New KeysetFactor("0050030106000901120102001000").ConvertToInstallKey(Guid.NewGuid())))
    Assert.False(validator.DoesKeyMatchKeyset("BCDFG-HJKLN"))
  End Sub

  <Fact>
  Public Sub UnvalidatedSuretyCarriesTheKeyAndThisMachinesIdentifiers()
    Dim validator = NewValidator()
    Dim key = TestServers.NewKey()

    ' The unvalidated surety comes back serialized and opens with the keyset password. Its
    ' InstallGuid is the Guid that the fixture's factor decodes from the key. A fresh
    ' MachineNameFinder on the same machine gives the same hash as the one the surety carries.
    Dim sent = Surety.DeserializeSurety(validator.GetUnvalidatedSurety(key), TestServers.Password)
    Assert.Equal(New KeysetFactor(TestServers.Parameter).ConvertFromInstallKey(key), sent.InstallGuid)
    Assert.Equal(TestServers.KeysetName, sent.Keyset)
    Assert.Equal(EnumValidationStatus.Account_Activated, sent.ValidationStatus)
    Assert.Equal(New MachineNameFinder().GetIdentifiers()(0).HashedValue, Assert.Single(sent.InstallIdentifiers).HashedValue)

    Assert.Throws(Of InstallKeyException)(Function() validator.GetUnvalidatedSurety("BCDFG-HJKLN"))
    validator.IdentifierFinders.Clear()
    ' With the finder list emptied, the same valid key is refused, so a surety cannot be built
    ' without an identifier.
    Assert.Throws(Of InstallKeyException)(Function() validator.GetUnvalidatedSurety(key))
  End Sub

  <Fact>
  Public Sub TheStandInRefusesToValidate()
    Dim validator = NewValidator()
    validator.SetServiceAddress(New Uri(_servers.StandIn, "Validator"))

    ' RefusingLicenceServer.Validate answers every "Validate" request with InvalidKey. A string
    ' that DoesKeyMatchKeyset rejects also ends as InvalidKey, not as an exception.
    Assert.Equal(EnumValidateResult.InvalidKey, validator.ValidateAgainstServer(TestServers.NewKey()))
    Assert.Equal(EnumValidateResult.InvalidKey, validator.ValidateAgainstServer("BCDFG-HJKLN"))
    Assert.False(validator.IsValidated)
  End Sub

  <Fact>
  Public Sub EachRefusingServerResultIsMapped()
    Dim validator = NewValidator()
    validator.SetServiceAddress(New Uri(_servers.Scripted, "Validator"))
    Dim key = TestServers.NewKey()
    ' The Scripted server replies with whatever Answers.Result holds. This lambda sets it and
    ' validates, so each assert maps one server result name to the client's outcome.
    Dim answer = Function(result As String)
                   _servers.Answers.Result = result
                   Return validator.ValidateAgainstServer(key)
                 End Function

    Assert.Equal(EnumValidateResult.InvalidKey, answer("InvalidKey"))
    Assert.Equal(EnumValidateResult.ServerSuretyRevision, answer("ServerSuretyRevision"))
    ' The result name is spelt "ServerVersionMissmatch", and it is that spelling that maps to
    ' EnumValidateResult.ServerVersionMismatch.
    Assert.Equal(EnumValidateResult.ServerVersionMismatch, answer("ServerVersionMissmatch"))
    Assert.Throws(Of InstallKeyException)(Function() answer("IncompleteRequest"))
    Assert.Equal("ServerSideException: scripted refusal", Assert.Throws(Of InstallKeyException)(Function() answer("Failed")).Message)
    Assert.Equal("InstallKeyExpired", Assert.Throws(Of InstallKeyException)(Function() answer("InstallKeyExpired")).Message)
    ' Violation is not handled and throws NotImplementedException. A result name the client does
    ' not know throws ArgumentException rather than InstallKeyException.
    Assert.Throws(Of NotImplementedException)(Function() answer("Violation"))
    Assert.Throws(Of ArgumentException)(Function() answer("NoSuchResult"))
    ' None of the answers above marks the validator as validated.
    Assert.False(validator.IsValidated)
  End Sub

  <Fact>
  Public Sub ARevokedKeyClearsTheStoredSuretyEncryptedWhenAsked()
    Dim storageFile = Path.GetTempFileName()
    ' The file is seeded with content so that the Revoked answer has something stored to replace.
    ' The test checks only that what is written back holds a SuretyXml element.
    File.WriteAllText(storageFile, "<Surety />")
    Dim validator = NewValidator(storageFile)
    validator.EncryptLocalSurety = True
    validator.SetServiceAddress(New Uri(_servers.Scripted, "Validator"))
    _servers.Answers.Result = "Revoked"

    Assert.Equal(EnumValidateResult.Revoked, validator.ValidateAgainstServer(TestServers.NewKey()))
    Assert.Contains("<SuretyXml>", File.ReadAllText(storageFile))
    Assert.False(validator.IsValidated)
  End Sub

  <Fact>
  Public Sub AnswerToAnotherRequestIsRejected()
    ' The scripted answer names a different request, and both ValidatorRequest and
    ' ApiProcessorRequest responses are checked against their request name. So the validator and
    ' Api both refuse the answer, whatever its result.
    _servers.Answers.ResponseName = "Other"
    _servers.Answers.Result = "InvalidKey"
    Dim validator = NewValidator()
    validator.SetServiceAddress(New Uri(_servers.Scripted, "Validator"))
    Assert.Throws(Of InstallKeyException)(Function() validator.ValidateAgainstServer(TestServers.NewKey()))

    Dim api As New Api(New Uri(_servers.Scripted, "Api"), "key", "login", "password")
    Assert.StartsWith("The request name does not match", Assert.Throws(Of InstallKeyException)(Function() api.ServerVersion).Message)
  End Sub

  <Fact>
  Public Sub ServiceAddressRules()
    Dim validator = NewValidator()
    Dim key = TestServers.NewKey()
    ' With no address set, server calls fail with InvalidOperationException before anything is
    ' sent. The binding and endpoint must both be given; a single Nothing throws
    ' ArgumentNullException.
    Assert.Throws(Of InvalidOperationException)(Function() validator.ValidateAgainstServer(key))
    Assert.Throws(Of InvalidOperationException)(Function() validator.IsTrialExpired(EnumIsTrialMethodology.ServerOnly))
    Assert.Throws(Of ArgumentNullException)(Sub() validator.SetServiceAddress(Nothing, New EndpointAddress(New Uri(_servers.StandIn, "Validator"))))
    Assert.Throws(Of ArgumentNullException)(Sub() validator.SetServiceAddress(New BasicHttpBinding(), Nothing))

    ' the binding pair wins over the Uri until it is cleared
    validator.SetServiceAddress(New Uri(TestServers.FreeAddress(), "Validator"))
    validator.SetServiceAddress(New BasicHttpBinding(), New EndpointAddress(New Uri(_servers.StandIn, "Validator")))
    Assert.Equal(EnumValidateResult.InvalidKey, validator.ValidateAgainstServer(key))
    validator.SetServiceAddress(Nothing, Nothing)
    ' Passing Nothing for both clears the pair, and the Uri from FreeAddress applies again.
    ' Nothing answers there, which gives EndpointNotFoundException.
    Assert.Throws(Of EndpointNotFoundException)(Function() validator.ValidateAgainstServer(key))
    ' The CType selects the String overload; a string of Nothing clears the Uri as well, so the
    ' validator is back to having no address.
    validator.SetServiceAddress(CType(Nothing, String))
    Assert.Throws(Of InvalidOperationException)(Function() validator.ValidateAgainstServer(key))
  End Sub

  <Fact>
  Public Sub LocalCallsNeedAValidatedSurety()
    Dim validator = NewValidator()
    Assert.False(validator.IsValidated)
    Assert.Throws(Of InstallKeyException)(Function() validator.LocalSuretyContent)
    Assert.Throws(Of InstallKeyException)(Sub() validator.InvalidateLocalSurtey())
    ' This validator has no service address, yet the call fails with InstallKeyException, not
    ' InvalidOperationException: the validated state is checked before the address.
    Assert.Throws(Of InstallKeyException)(Function() validator.InvalidateUsageAgainstServer())
    Assert.Throws(Of InstallKeyException)(Function() validator.IsTrialExpired(EnumIsTrialMethodology.LocalOnly))
  End Sub

  <Fact>
  Public Sub ApplyValidatedSuretyRefusesASuretyNotMarkedOk()
    Dim validator = NewValidator()
    ' A surety whose status is Account_Activated, as GetUnvalidatedSurety makes it, is not
    ' accepted as validated. A surety with its status left at the default throws
    ' NotImplementedException, and one sealed with another password fails to open.
    Assert.Throws(Of InstallKeyException)(Sub() validator.ApplyValidatedSurety(validator.GetUnvalidatedSurety(TestServers.NewKey())))
    Dim unset As New Surety() With {.Keyset = TestServers.KeysetName}
    Assert.Throws(Of NotImplementedException)(Sub() validator.ApplyValidatedSurety(Surety.SerializeSurety(unset, TestServers.Password)))
    Assert.Throws(Of InstallKeyException)(Sub() validator.ApplyValidatedSurety(Surety.SerializeSurety(unset, "another password")))
    Assert.False(validator.IsValidated)
  End Sub

  <Fact>
  Public Sub StoragesNameTheirFileAfterTheKeysetAndRestoreWhatTheyKept()
    Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    Dim current = Directory.GetCurrentDirectory()
    ' FileSuretyStorage without a path writes to the current directory, so the test moves into a
    ' new empty folder and restores the old directory in Finally.
    Directory.SetCurrentDirectory(folder)
    Try
      Dim file As New FileSuretyStorage()
      ' The file name is derived from the keyset name: "my/set" plus a NUL character becomes
      ' ".lmimyset.dat", with the slash and NUL dropped and ".lmi" and ".dat" added. Before
      ' anything is persisted, RestoreSurety returns Nothing.
      file.Initialize("my/set" & Chr(0))
      Assert.Null(file.RestoreSurety())
      file.PersistSurety("kept")
      Assert.True(IO.File.Exists(Path.Combine(folder, ".lmimyset.dat")))
      Assert.Equal("kept", file.RestoreSurety())
    Finally
      Directory.SetCurrentDirectory(current)
    End Try

    ' A random file name keeps runs from reading each other's isolated storage.
    Dim isolated As New IsolatedSuretyStorage() With {.FilePath = Guid.NewGuid().ToString("N") & ".dat"}
    isolated.Initialize(TestServers.KeysetName)
    Assert.Null(isolated.RestoreSurety())
    isolated.PersistSurety("kept")
    Assert.Equal("kept", isolated.RestoreSurety())
  End Sub

  <Fact>
  Public Sub EveryApiCallIsRefusedByTheStandIn()
    Dim api As New Api(New Uri(_servers.StandIn, "Api"), "key", "login", "password")
    ' Every Api call reaches the server and gets RefusingLicenceServer.ApiProcess's ApiError
    ' answer. The client turns it into an InstallKeyException whose message holds that content.
    ' ServerVersion is wrapped in ToString because a Sub lambda cannot be a bare property read. A
    ' filter of type None with a string value passes the client's checks for PKKeyset.
    Dim calls As New List(Of Action) From {
      Sub() api.ServerVersion.ToString(),
      Sub() api.ReadKeyset(1),
      Sub() api.ReadKeyset("name"),
      Sub() api.ReadKeysets(New KeysetFilter(EnumServerKeysetField.PKKeyset, EnumServerFilterType.None, "dropped"), New KeysetSort(), 0, 5),
      Sub() api.ReadKeysetsCount(New KeysetFilter()),
      Sub() api.ReadSureKey(1),
      Sub() api.ReadSureKeys(New SureKeyFilter(EnumServerSureKeyField.KeysetName, EnumServerFilterType.Contains, "x"), New SureKeySort(), 0, 5),
      Sub() api.ReadSureKeysCount(New SureKeyFilter()),
      Sub() api.CreateSureKey(1, "Customer", 1, Date.Today, New List(Of ApiSureKeyProperty) From {New ApiSureKeyProperty()}),
      Sub() api.UpdateSureKeyIsRevoked(1, True),
      Sub() api.UpdateSureKeyViolationLimit(1, 2),
      Sub() api.UpdateSureKeyTrialExpiresDate(1, Nothing),
      Sub() api.UpdateSureKeyCustomerName(1, "Customer"),
      Sub() api.DeleteSureKey(1),
      Sub() api.CreateSureKeyProperty(1, 1, "value"),
      Sub() api.UpdateSureKeyProperty(1, 1, "value"),
      Sub() api.DeleteSureKeyProperty(1, 1)}

    For Each apiCall In calls
      Assert.Contains("stand-in refuses", Assert.Throws(Of InstallKeyException)(apiCall).Message)
    Next
  End Sub

  <Fact>
  Public Sub ApiMapsEachRefusingResult()
    ' This uses the overload that takes a binding and an endpoint. A KeysetFilter of Nothing
    ' passes the client's checks and reaches the server.
    Dim api As New Api(New BasicHttpBinding(), New EndpointAddress(New Uri(_servers.Scripted, "Api")), "key", "login", "password")
    Dim answer = Function(result As String)
                   _servers.Answers.Result = result
                   Return api.ReadKeysetsCount(CType(Nothing, KeysetFilter))
                 End Function

    Assert.Contains("generic type system error", Assert.Throws(Of InstallKeyException)(Function() answer("Failed")).Message)
    ' For ApiError, the server's ResponseContent is placed at the end of the message after "Error
    ' Content: ".
    Assert.EndsWith("Error Content: scripted refusal", Assert.Throws(Of InstallKeyException)(Function() answer("ApiError")).Message)
    Assert.Contains("unprocessable result", Assert.Throws(Of InstallKeyException)(Function() answer("None")).Message)
    Assert.Throws(Of ArgumentException)(Function() answer("NoSuchResult"))
  End Sub

  <Fact>
  Public Sub ApiArgumentsAndFiltersAreCheckedBeforeAnythingIsSent()
    Dim api As New Api(New Uri(TestServers.FreeAddress(), "Api"), "key", "login", "password")
    Dim keysets = Function(filter As KeysetFilter) api.ReadKeysets(filter, Nothing, 0, 5)
    Dim sureKeys = Function(filter As SureKeyFilter) api.ReadSureKeys(filter, Nothing, 0, 5)

    ' 1L is a Long and is refused for PKKeyset, while the Integer 1 on the next line gets past the
    ' value-type check and fails on Contains instead. Name and CustomerName refuse an Integer
    ' value.
    Assert.StartsWith("Incorrect Filter Value Type", Assert.Throws(Of InstallKeyException)(Function() keysets(New KeysetFilter(EnumServerKeysetField.PKKeyset, EnumServerFilterType.Equals, 1L))).Message)
    Assert.StartsWith("Invalid filter of type Contains", Assert.Throws(Of InstallKeyException)(Function() keysets(New KeysetFilter(EnumServerKeysetField.PKKeyset, EnumServerFilterType.Contains, 1))).Message)
    Assert.StartsWith("Incorrect Filter Value Type", Assert.Throws(Of InstallKeyException)(Function() keysets(New KeysetFilter(EnumServerKeysetField.Name, EnumServerFilterType.Equals, 1))).Message)
    Assert.StartsWith("Incorrect Filter Value Type", Assert.Throws(Of InstallKeyException)(Function() sureKeys(New SureKeyFilter(EnumServerSureKeyField.CustomerName, EnumServerFilterType.Equals, 1))).Message)
    Assert.StartsWith("Invalid filter of type BeginsWith", Assert.Throws(Of InstallKeyException)(Function() sureKeys(New SureKeyFilter(EnumServerSureKeyField.FKKeyset, EnumServerFilterType.BeginsWith, 1))).Message)
    ' An Equals filter on KeyValue is not handled and throws NotImplementedException.
    Assert.Throws(Of NotImplementedException)(Function() sureKeys(New SureKeyFilter(EnumServerSureKeyField.KeyValue, EnumServerFilterType.Equals, "k")))
    ' A 0 as the third argument throws ArgumentException, and a customer name of Nothing throws
    ' ArgumentNullException, both before sending.
    Assert.Throws(Of ArgumentException)(Function() api.CreateSureKey(1, "Customer", 0, Nothing, Nothing))
    Assert.Throws(Of ArgumentNullException)(Function() api.CreateSureKey(1, Nothing, 1, Nothing, Nothing))
    Assert.Throws(Of ArgumentNullException)(Sub() api.UpdateSureKeyCustomerName(1, Nothing))
  End Sub

End Class
