Imports System.IO
Imports _3CX_InsideLampConfig.Language

''' <summary>
''' Puts the phone plug-in (Configuration.PluginName, beside this program) into the phone program's
''' folder and takes it out again, telling the user each outcome. The folder is the registry value
''' PhoneFolder, else the folder PhoneProgram in the user's home.
''' </summary>
Public Class Settings_Plugin

    Public Const RegPhoneFolder As String = "PhoneFolder"

    Public Shared Sub Install_Plugin()
        Dim source As String = Path.Combine(Utility.AppRootPath, Configuration.PluginName)
        Dim folder As String = PhoneFolder()
        If Not File.Exists(source) Then
            Tell("PluginFileMissing", source)
        ElseIf Not Directory.Exists(folder) Then
            Tell("PhoneFolderMissing", folder)
        Else
            File.Copy(source, Path.Combine(folder, Configuration.PluginName), True)
            Tell("PluginInstalled", folder)
        End If
    End Sub

    Public Shared Sub RemovePlugin()
        Dim folder As String = PhoneFolder()
        Dim target As String = Path.Combine(folder, Configuration.PluginName)
        If Not Directory.Exists(folder) Then
            Tell("PhoneFolderMissing", folder)
        ElseIf Not File.Exists(target) Then
            Tell("PluginNotInstalled", folder)
        Else
            File.Delete(target)
            Tell("PluginRemoved", folder)
        End If
    End Sub

    Private Shared Function PhoneFolder() As String
        Dim folder As String = Settings.ReadRegKey(RegPhoneFolder)
        If folder.Length = 0 Then
            folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PhoneProgram")
        End If
        Return folder
    End Function

    Private Shared Sub Tell(ByVal text As String, ByVal place As String)
        MessageBox.Show(String.Format(ThreadingLanguage.GetString(text), place))
    End Sub

End Class
