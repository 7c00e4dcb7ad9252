Public Class AppLicense
    ''' <summary>
    ''' These are shared fields, so the process holds one licence state. _Upgrade is held as text,
    ''' but the Upgrade property exposes a Date.
    ''' </summary>
    Public Shared _Product_name As String = Nothing, SmsEnabled As Boolean = False, _SMS_SenderID As String, _Support As Boolean = False, _Upgrade As String = Nothing, _Version As String
    Public Shared _usageDatesLeft As Integer
    ''' <summary>
    ''' One validator instance is shared by all callers.
    ''' </summary>
    Public Shared _license As License.ClientSide.ClientSideValidator
    Private Sub InitializeValidator(ByVal b As License.ClientSide.ClientSideValidator)
    End Sub
    Public Shared Function ValidateKey(ByVal key As String) As License.Common.EnumValidateResult
    End Function
    Public Shared Function InvalidateUsage() As Boolean

    End Function

    Public Shared Function DoesInstallKeyMatchKeyset(ByVal installKey As String) As Boolean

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

        End Get
    End Property
    Public Shared ReadOnly Property Installkey() As String
        Get

        End Get
    End Property
    Public Shared ReadOnly Property MaxInstalls() As Integer
        Get

        End Get
    End Property
    Public Shared ReadOnly Property CustomerName() As String
        Get

        End Get
    End Property
    Public Shared ReadOnly Property IsTrial() As Boolean
        Get

        End Get
    End Property
    Public Shared ReadOnly Property TrialExpiresDate() As Date
        Get

        End Get
    End Property
    Public Shared ReadOnly Property IsLicensed() As Boolean
        Get

        End Get
    End Property

    Public Shared ReadOnly Property IsTrialExpired() As Boolean
        Get

        End Get
    End Property
    Public Shared Function convertintoArrayList(ByVal str As String) As ArrayList

    End Function
    Public Shared Function CreateKey(ByVal Customername As String) As String

    End Function
End Class
