''' <summary>
''' Keeps one shared licence validator and exposes licence checks and licence facts through shared
''' members. The shared constructor builds the validator from the keyset constants, then points it
''' at a licence server and a surety file, so the first use of any shared member triggers that
''' setup. ValidateKey runs a local keyset check before any server call. InvalidateUsage turns every
''' failure into False. The licence-fact properties read the validator directly, so they show
''' whatever it holds at that moment.
''' </summary>
Public Class AppLicense
    Public Shared _Product_name As String = Nothing, SmsEnabled As Boolean = False, _SMS_SenderID As String, _Support As Boolean = False, _Upgrade As String = Nothing, _Version As String
    Public Shared _usageDatesLeft As Integer
    ''' <summary>
    ''' Set once by the shared constructor and read by every member that validates or reports
    ''' licence facts, so replacing it from outside changes what all of them see.
    ''' </summary>
    Public Shared _license As License.ClientSide.ClientSideValidator

    ''' <summary>
    ''' The program's own keyset, made once for it; the validator checks these values against each
    ''' other and refuses to start otherwise.
    ''' </summary>
    Private Const LockKeysetName As String = "3CXInsideLampConfig"
    Private Const LockPassword As String = "ZWulWMQxMrlupzQUzwoD3pfIVHqfes53"
    Private Const LockFactor As String = "j+5hFvj+OcdWvBFxiwOg3rfVinmy7ZIUvJl9AoP5caNnBMW+2WcJvOdVk/YM/wWAgTyDRaYTh5LxaE60WnAGzg=="
    Private Const LockValidationCode As String = "zOHTAPkB5VeM9AUIt2tJvDPQpSd2Rw0maoquZjotimNEvrUTlUMye9FBEMROYS5LiWXN9q3acAhRbFBXIkV8/q5x51n3F4faKSkeOj9c9UbdO8/2u+ixu6t9f9GvHMx9OPFEPoKftd4ZCfJ7X9MaY30JPrFADs4OsRshzUJHVv5v/LulI+yRLVzWLBR9mcga"

    Private Const DefaultLicenceServer As String = "http://127.0.0.1:8733/LicenceServer/Validator"

    Shared Sub New()
        ' The validator must exist before InitializeValidator configures it. Any exception in this
        ' constructor surfaces as a TypeInitializationException and leaves the class unusable for
        ' the rest of the process.
        _license = New License.ClientSide.ClientSideValidator(LockKeysetName, LockPassword, LockFactor, LockValidationCode)
        InitializeValidator(_license)
    End Sub

    ''' <summary>
    ''' The licence server is the registry value LicenceServer, else this machine's stand-in address;
    ''' the surety is kept in Configuration.LicenseFile.
    ''' </summary>
    Private Shared Sub InitializeValidator(ByVal b As License.ClientSide.ClientSideValidator)
        Dim server As String = Settings.ReadRegKey("LicenceServer")
        ' Only an empty registry value selects the local default. Any non-empty value, even
        ' whitespace, is used as the address as it stands.
        b.SetServiceAddress(If(server.Length = 0, DefaultLicenceServer, server))
        b.SuretyStorage = New License.ClientSide.FileSuretyStorage(Configuration.LicenseFile)
    End Sub

    ''' <summary>
    ''' Checks the key against the keyset, then asks the licence server to validate it.
    ''' </summary>
    Public Shared Function ValidateKey(ByVal key As String) As License.Common.EnumValidateResult
        ' Keys that fail the local keyset check return InvalidKey without any network round trip.
        If Not _license.DoesKeyMatchKeyset(key) Then
            Return License.Common.EnumValidateResult.InvalidKey
        End If
        ' Exceptions from the server call are not caught here and reach the caller, unlike in
        ' InvalidateUsage.
        Return _license.ValidateAgainstServer(key)
    End Function

    ''' <summary>
    ''' Releases this machine's usage at the licence server; False when it was not released.
    ''' </summary>
    Public Shared Function InvalidateUsage() As Boolean
        Try
            Return _license.InvalidateUsageAgainstServer() = License.Common.EnumInvalidateUsageResult.Ok
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function DoesInstallKeyMatchKeyset(ByVal installKey As String) As Boolean
        Return _license.DoesKeyMatchKeyset(installKey)
    End Function
    Public Shared ReadOnly Property SMS() As Boolean
        Get

        End Get
    End Property
    Public Shared ReadOnly Property Support() As Boolean
        Get

        End Get
    End Property
    Public Shared ReadOnly Property Upgrade() As Date
        Get

        End Get
    End Property
    Public Shared ReadOnly Property Version() As String
        Get

        End Get
    End Property
    Public Shared ReadOnly Property InstallCount() As Integer
        Get
            ' InstallCount and MaxInstalls read UsageCount and ViolationLimit from
            ' LocalSuretyContent, the content the validator holds for its surety.
            Return _license.LocalSuretyContent.UsageCount
        End Get
    End Property
    Public Shared ReadOnly Property Installkey() As String
        Get

        End Get
    End Property
    Public Shared ReadOnly Property MaxInstalls() As Integer
        Get
            Return _license.LocalSuretyContent.ViolationLimit
        End Get
    End Property
    Public Shared ReadOnly Property CustomerName() As String
        Get
            Return _license.LocalSuretyContent.CustomerName
        End Get
    End Property
    Public Shared ReadOnly Property IsTrial() As Boolean
        Get
            Return _license.LocalSuretyContent.IsTrial
        End Get
    End Property
    Public Shared ReadOnly Property TrialExpiresDate() As Date
        Get
            Return _license.LocalSuretyContent.TrialExpires
        End Get
    End Property
    Public Shared ReadOnly Property IsLicensed() As Boolean
        Get
            Return _license.IsValidated
        End Get
    End Property

    Public Shared ReadOnly Property IsTrialExpired() As Boolean
        Get
            ' ServerThenLocal is the methodology passed to the validator for deciding whether the
            ' trial has expired.
            Return _license.IsTrialExpired(License.Common.EnumIsTrialMethodology.ServerThenLocal)
        End Get
    End Property
    Public Shared Function convertintoArrayList(ByVal str As String) As ArrayList

    End Function
    Public Shared Function CreateKey(ByVal Customername As String) As String

    End Function
End Class
