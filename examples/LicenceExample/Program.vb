''' <summary>
''' Drives each public operation of the licence library against a licence server (the stand-in refuses
''' everything) and prints what each returned or raised. Argument: the server's base address.
''' The keyset is the example's own, made here; it is never the program's.
''' </summary>
Module Program

    ''' <summary>
    ''' Identify the example keyset; the same password encrypts the factor and is hashed into the
    ''' validation code in Main.
    ''' </summary>
    Private Const KeysetName As String = "ExampleKeyset"
    Private Const KeysetPassword As String = "example keyset password"
    ''' <summary>
    ''' The ProductKeyCodec parameter: 28 characters, the 7 blocks of 4 that KeysetFactor expects.
    ''' </summary>
    Private Const KeysetParameter As String = "0121045009911300007006010800"

    ''' <summary>
    ''' A caller's own identifier finder: this machine's name.
    ''' </summary>
    Private Class MachineNameFinder
        Implements IIdentifierFinder

        ''' <summary>
        ''' The identifier this finder makes carries the same name.
        ''' </summary>
        Public ReadOnly Property Name As String Implements IIdentifierFinder.Name
            Get
                Return "MachineName"
            End Get
        End Property

        Public Function GetIdentifiers() As IList(Of InstallIdentifier) Implements IIdentifierFinder.GetIdentifiers
            ' One identifier per call; InstallIdentifier keeps only the SHA-256 hash of the
            ' machine name.
            Return New List(Of InstallIdentifier) From {New InstallIdentifier(Name, Environment.MachineName)}
        End Function
    End Class

    ''' <summary>
    ''' Prints the result, or the exception's type and message, so a failing operation does not stop
    ''' the rest of Main.
    ''' </summary>
    Private Sub Run(operation As String, action As Func(Of Object))
        Try
            Console.WriteLine("{0}: {1}", operation, action())
        Catch ex As Exception
            Console.WriteLine("{0}: raised {1}: {2}", operation, ex.GetType().Name, ex.Message)
        End Try
    End Sub

    Sub Main(args As String())
        ' The endpoint names Validator and Api are appended directly to this base address, so it
        ' needs a trailing slash.
        Dim server As String = If(args.Length > 0, args(0), "http://127.0.0.1:8733/LicenceServer/")

        ' The validator gets the parameter encrypted with the keyset password and KeysetVector;
        ' Crypter raises CryptographicException on it under any other password.
        Dim factor As String = New Crypter(KeysetPassword, KeysetFactor.KeysetVector).Encrypt(KeysetParameter)
        Dim hasher As New Hasher(EnumHashSize.SHA512)
        ' Each salted SHA-512 hash is 64 hash bytes plus 8 salt bytes, 72 bytes or 96 Base64
        ' characters, so the code is 192 characters; the random salt makes it differ on each run.
        Dim validationCode As String = hasher.ComputeHashWithSalt(KeysetPassword) & hasher.ComputeHashWithSalt(KeysetName)
        ' A fresh install key from a random Guid, encoded with the plain parameter rather than the
        ' encrypted factor.
        Dim key As String = New KeysetFactor(KeysetParameter).ConvertToInstallKey(Guid.NewGuid())

        ' Assigned inside the lambda so that the later operations share the one validator built
        ' there.
        Dim validator As ClientSideValidator = Nothing
        Run("ClientSideValidator locked to " & KeysetName, Function()
                                                               validator = New ClientSideValidator(KeysetName, KeysetPassword, factor, validationCode)
                                                               Return "ok"
                                                           End Function)
        ' Dropping the first character changes the first salted hash, to show what the constructor
        ' does with an altered code.
        Run("ClientSideValidator with a wrong validation code", Function() New ClientSideValidator(KeysetName, KeysetPassword, factor, validationCode.Substring(1)))
        Run("DoesKeyMatchKeyset " & key, Function() validator.DoesKeyMatchKeyset(key))
        ' A key with none of the parameter's 7-block shape, for comparison with the well-formed
        ' key above.
        Run("DoesKeyMatchKeyset BCDFG-HJKLN", Function() validator.DoesKeyMatchKeyset("BCDFG-HJKLN"))
        Run("GetUnvalidatedSurety with the default finders", Function() validator.GetUnvalidatedSurety(key).Length)
        ' Replaces the default finders with only the caller's, so the two printed surety lengths
        ' can be compared.
        validator.IdentifierFinders.Clear()
        validator.IdentifierFinders.Add(New MachineNameFinder())
        Run("GetUnvalidatedSurety with only the caller's finder, characters", Function() validator.GetUnvalidatedSurety(key).Length)

        ' Server calls go to the Validator endpoint under the base address.
        validator.SetServiceAddress(server & "Validator")
        Run("ValidateAgainstServer", Function() validator.ValidateAgainstServer(key))
        Run("IsValidated", Function() validator.IsValidated)
        ' These four run before any validation has succeeded, to show the unvalidated state.
        Run("IsTrialExpired before validation", Function() validator.IsTrialExpired(EnumIsTrialMethodology.LocalOnly))
        Run("InvalidateUsageAgainstServer before validation", Function() validator.InvalidateUsageAgainstServer())
        Run("LocalSuretyContent before validation", Function() validator.LocalSuretyContent.CustomerName)

        Dim file As New FileSuretyStorage(IO.Path.Combine(IO.Path.GetTempPath(), "example-surety.dat"))
        ' The file storage is initialised with the keyset name before it is written, then read
        ' back inside Run.
        file.Initialize(KeysetName)
        file.PersistSurety("example surety text")
        Run("FileSuretyStorage restores", Function() file.RestoreSurety())
        Dim isolated As New IsolatedSuretyStorage()
        ' Initialize and PersistSurety also run inside Run here, so a failure in any of the three
        ' steps is printed.
        Run("IsolatedSuretyStorage restores", Function()
                                                  isolated.Initialize(KeysetName)
                                                  isolated.PersistSurety("example surety text")
                                                  Return isolated.RestoreSurety()
                                              End Function)

        ' Api.ApiProcess puts the login in Keyset and the API key in Countersign, and signs each
        ' request with the API password.
        Dim api As New Api(New Uri(server & "Api"), "example api key", "example login", "example api password")
        Run("Api.ServerVersion", Function() api.ServerVersion)
        Run("Api.ReadKeyset(1)", Function() api.ReadKeyset(1))
        Run("Api.ReadKeyset(name)", Function() api.ReadKeyset(KeysetName))
        ' Filters keysets whose Name begins with "Ex", uses the default sort, then passes 0 and
        ' 10.
        Run("Api.ReadKeysets", Function() api.ReadKeysets(New KeysetFilter(EnumServerKeysetField.Name, EnumServerFilterType.BeginsWith, "Ex"), New KeysetSort(), 0, 10))
        Run("Api.ReadKeysetsCount", Function() api.ReadKeysetsCount(New KeysetFilter()))
        Run("Api.ReadSureKey(1)", Function() api.ReadSureKey(1))
        ' The value 1 is passed as an Integer for FKKeyset, unlike the failing filter calls at the
        ' end.
        Run("Api.ReadSureKeys", Function() api.ReadSureKeys(New SureKeyFilter(EnumServerSureKeyField.FKKeyset, EnumServerFilterType.Equals, 1), New SureKeySort(), 0, 10))
        Run("Api.ReadSureKeysCount", Function() api.ReadSureKeysCount(New SureKeyFilter()))
        ' A violation limit of 1 is the lowest that the rule checked at the end allows.
        Run("Api.CreateSureKey", Function() api.CreateSureKey(1, "Customer", 1, Nothing, Nothing))
        ' Operations with no result return "ok" so that Run has something to print.
        Run("Api.UpdateSureKeyIsRevoked", Function()
                                              api.UpdateSureKeyIsRevoked(1, True)
                                              Return "ok"
                                          End Function)
        Run("Api.UpdateSureKeyViolationLimit", Function()
                                                   api.UpdateSureKeyViolationLimit(1, 2)
                                                   Return "ok"
                                               End Function)
        Run("Api.UpdateSureKeyTrialExpiresDate", Function()
                                                     api.UpdateSureKeyTrialExpiresDate(1, Date.Today.AddDays(30))
                                                     Return "ok"
                                                 End Function)
        Run("Api.UpdateSureKeyCustomerName", Function()
                                                 api.UpdateSureKeyCustomerName(1, "Customer")
                                                 Return "ok"
                                             End Function)
        Run("Api.DeleteSureKey", Function()
                                     api.DeleteSureKey(1)
                                     Return "ok"
                                 End Function)
        Run("Api.CreateSureKeyProperty", Function() api.CreateSureKeyProperty(1, 1, "value"))
        Run("Api.UpdateSureKeyProperty", Function()
                                             api.UpdateSureKeyProperty(1, 1, "value")
                                             Return "ok"
                                         End Function)
        Run("Api.DeleteSureKeyProperty", Function()
                                             api.DeleteSureKeyProperty(1, 1)
                                             Return "ok"
                                         End Function)

        ' Each call breaks the rule its label names, with no sort: a String for an Integer field,
        ' Contains on PKKeyset, an Integer for a String field, and a field that cannot be
        ' filtered.
        Run("Filter rule: PKKeyset takes an Integer", Function() api.ReadKeysets(New KeysetFilter(EnumServerKeysetField.PKKeyset, EnumServerFilterType.Equals, "1"), Nothing, 0, 10))
        Run("Filter rule: PKKeyset takes Equals or NotEquals", Function() api.ReadKeysets(New KeysetFilter(EnumServerKeysetField.PKKeyset, EnumServerFilterType.Contains, 1), Nothing, 0, 10))
        Run("Filter rule: CustomerName takes a String", Function() api.ReadSureKeys(New SureKeyFilter(EnumServerSureKeyField.CustomerName, EnumServerFilterType.Contains, 1), Nothing, 0, 10))
        Run("Filter rule: KeyValue cannot be filtered", Function() api.ReadSureKeys(New SureKeyFilter(EnumServerSureKeyField.KeyValue, EnumServerFilterType.Equals, "k"), Nothing, 0, 10))
        ' Same call as above, but with a violation limit of 0.
        Run("Rule: CreateSureKey needs a violation limit of 1 or more", Function() api.CreateSureKey(1, "Customer", 0, Nothing, Nothing))
    End Sub

End Module
