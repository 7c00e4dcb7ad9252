Imports Microsoft.Win32

Namespace Settings_Lampe

    ''' <summary>
    ''' The lamp program's stored settings, kept as text values in its registry key: each phone
    ''' status's colour as "red,green,blue", the licence key, and the settings that point the
    ''' program at this machine (LicenceServer, PhoneFolder).
    ''' </summary>
    Public Class Settings

        Public Const RegistryPath As String = "Software\3CXInsideLampConfig"
        Public Const RegLicenseKey As String = "LicenseKey"

        Public Shared ReadOnly Property Free As StatusColour
            Get
                Return ReadColour("Free", 0, 255, 0)
            End Get
        End Property

        Public Shared ReadOnly Property Optaget As StatusColour
            Get
                Return ReadColour("Optaget", 255, 0, 0)
            End Get
        End Property

        Public Shared ReadOnly Property Away As StatusColour
            Get
                Return ReadColour("Away", 255, 255, 0)
            End Get
        End Property

        Public Shared ReadOnly Property aAway As StatusColour
            Get
                Return ReadColour("aAway", 255, 128, 0)
            End Get
        End Property

        Public Shared ReadOnly Property Lunch As StatusColour
            Get
                Return ReadColour("Lunch", 0, 0, 255)
            End Get
        End Property

        Public Shared ReadOnly Property Ringing As StatusColour
            Get
                Return ReadColour("Ringing", 255, 0, 255)
            End Get
        End Property

        ''' <summary>
        ''' A value that is not stored reads as an empty string.
        ''' </summary>
        Public Shared Function ReadRegKey(ByVal name As String) As String
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryPath)
                If key Is Nothing Then
                    Return String.Empty
                End If
                Return CStr(key.GetValue(name, String.Empty))
            End Using
        End Function

        Public Shared Sub WriteRegKey(ByVal name As String, ByVal value As String)
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryPath)
                key.SetValue(name, value)
            End Using
        End Sub

        ''' <summary>
        ''' A colour that is missing, or not three numbers from 0 to 255, gives the status's default.
        ''' </summary>
        Private Shared Function ReadColour(ByVal name As String, ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As StatusColour
            Dim parts As String() = ReadRegKey(name).Split(","c)
            Dim values(2) As Integer
            If parts.Length = 3 AndAlso Enumerable.Range(0, 3).All(Function(i) Integer.TryParse(parts(i), values(i)) AndAlso values(i) >= 0 AndAlso values(i) <= 255) Then
                Return New StatusColour(values(0), values(1), values(2))
            End If
            Return New StatusColour(red, green, blue)
        End Function

    End Class

    Public Class StatusColour

        Public Sub New(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer)
            valueR = red
            valueG = green
            valueB = blue
        End Sub

        Public ReadOnly Property valueR As Integer
        Public ReadOnly Property valueG As Integer
        Public ReadOnly Property valueB As Integer

    End Class

End Namespace
