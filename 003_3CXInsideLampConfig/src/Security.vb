Imports _3CX_InsideLampConfig.Language
Imports License.Common

''' <summary>
''' The program's licence layer over AppLicense: what the main window asks about the licence, the
''' activation of the key typed in it, and the release of this machine's usage on closing.
''' </summary>
Public Module Security

    Public Const NeverExpires As Integer = 238470

    ''' <summary>
    ''' The outcome of the last activation: a text name of the Language resources and its argument.
    ''' </summary>
    Private _activationText As String
    Private _activationArgument As Object

    Public Function IsActivated() As Boolean
        Return AppLicense.IsLicensed
    End Function

    Public Function Validate() As Boolean
        Return IsActivated() AndAlso Not (AppLicense.IsTrial AndAlso AppLicense.IsTrialExpired)
    End Function

    ''' <summary>
    ''' 0 when not activated, 1 when the trial has expired, NeverExpires for a full licence, else the
    ''' days the trial has left.
    ''' </summary>
    Public ReadOnly Property IsActivateValue As Integer
        Get
            If Not IsActivated() Then
                Return 0
            ElseIf Not AppLicense.IsTrial Then
                Return NeverExpires
            ElseIf AppLicense.IsTrialExpired Then
                Return 1
            End If
            Return (AppLicense.TrialExpiresDate - Date.Today).Days
        End Get
    End Property

    Public Function GetInfo() As Object
        Return New With {.Licenses = AppLicense.MaxInstalls, .Name = AppLicense.CustomerName, .ActivationsCount = AppLicense.InstallCount}
    End Function

    ''' <summary>
    ''' Activates the key typed in the main window: checked against the keyset, then by the licence
    ''' server. Only a key the server accepted is kept for the licence details.
    ''' </summary>
    Public Sub Activate()
        Dim window As FrmMain = Application.OpenForms.OfType(Of FrmMain)().First()
        Dim key As String = window.TxtLicensekey.Text.Trim()
        _activationArgument = Nothing

        If key.Length = 0 Then
            _activationText = "LicKeyEmpty"
        ElseIf Not AppLicense.DoesInstallKeyMatchKeyset(key) Then
            _activationText = "LicKeyMalformed"
        Else
            Try
                Dim result As EnumValidateResult = AppLicense.ValidateKey(key)
                If result = EnumValidateResult.Ok Then
                    Settings.WriteRegKey(Settings.RegLicenseKey, key.Substring(key.LastIndexOf("-"c) + 1))
                    _activationText = "LicActivated"
                Else
                    _activationText = "LicRefused"
                    _activationArgument = result
                End If
            Catch ex As Exception
                _activationText = "LicActivationFailed"
                _activationArgument = ex.Message
            End Try
        End If

        MessageBox.Show(GetUserMessage())
        window.OnActivate()
    End Sub

    ''' <summary>
    ''' The outcome of the last activation, else the licence state, in the language picked.
    ''' </summary>
    Public Function GetUserMessage() As String
        If _activationText IsNot Nothing Then
            Return String.Format(ThreadingLanguage.GetString(_activationText), _activationArgument)
        End If

        Select Case IsActivateValue
            Case 0
                Return ThreadingLanguage.GetString("LicNotActivated")
            Case 1
                Return ThreadingLanguage.GetString("LicExpired")
            Case NeverExpires
                Return ThreadingLanguage.GetString("LicActive")
            Case Else
                Return String.Format(ThreadingLanguage.GetString("LicTrialDaysLeft"), IsActivateValue)
        End Select
    End Function

    ''' <summary>
    ''' Releases this machine's usage at the licence server.
    ''' </summary>
    Public Sub Shutdown()
        AppLicense.InvalidateUsage()
    End Sub

End Module
