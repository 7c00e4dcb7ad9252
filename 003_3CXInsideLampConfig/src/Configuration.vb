Public Class Configuration
    Public Shared ReadOnly Property LicenseFile As String
        Get

        End Get
    End Property

    Public Shared ReadOnly Property PluginName As String
        Get

        End Get
    End Property
End Class
