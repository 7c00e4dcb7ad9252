''' <summary>
''' Supplies two fixed settings as shared read-only properties: the license file's full path under
''' the application root, and the plugin assembly's file name.
''' </summary>
Public Class Configuration
    Public Shared ReadOnly Property LicenseFile As String
        Get
            ' The path is rebuilt on each read, so it follows Utility.AppRootPath's value at that
            ' moment.
            Return IO.Path.Combine(Utility.AppRootPath, "License.lic")
        End Get
    End Property

    Public Shared ReadOnly Property PluginName As String
        Get
            ' Only a file name with no folder, unlike LicenseFile.
            Return "InsideLampPlugin.dll"
        End Get
    End Property
End Class
