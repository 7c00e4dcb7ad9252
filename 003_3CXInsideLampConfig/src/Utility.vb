' Shared helpers for INI-style settings through the Windows private profile functions in kernel32,
' for colour and ringer-speed settings, and for application paths and flags. The declarations bind
' to the ANSI entry points, so strings are marshalled as ANSI text.
Imports System.Drawing
Imports System.Runtime.InteropServices, System.Text

Public Class Utility

    ''' <summary>
    ''' Arguments are passed by position: section, key, the value to write, then the file.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal SectionName As String, ByVal ItemName As String, ByVal KeyName As String, ByVal Filename As String) As Integer
    ''' <summary>
    ''' Binds the same ANSI entry point with Integer parameters, so a caller can pass 0 where the
    ''' API expects a string pointer. That sends a null section, key or value, which the API does
    ''' not treat as an empty string.
    ''' </summary>
    Private Declare Function WritePrivateProfileString1 Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal SectionName As Integer, ByVal ItemName As Integer, ByVal KeyName As Integer, ByVal Filename As String) As Integer
    <DllImport("kernel32.dll", EntryPoint:="GetPrivateProfileStringA")>
    Private Shared Function GetPrivateProfileString(ByVal SectionName As String, ByVal ItemName As String, ByVal Filename As String, ByVal Value As StringBuilder, ByVal Size As Integer, ByVal DefaultString As String) As Integer
    End Function

    Public Shared Sub Flush()
    End Sub
    Public Shared Function GetKeyValue(ByVal Section As String, ByVal KeyName As String, ByVal FileName As String) As String
    End Function
    Public Shared Sub WriteStringtofile(ByVal Section As String, ByVal Key As String, ByVal Value As String, ByVal FileName As String)
    End Sub
    Public Shared Sub WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String)
    End Sub


    Public Shared Function GetOptagetColor() As Color

    End Function

    Public Shared Function GetLedigColor() As Color

    End Function

    Public Shared Function GetRingerColor() As Color

    End Function

    Public Shared Function GetAwayColor() As Color

    End Function
    Public Shared Function GetAway2Color() As Color

    End Function
    Public Shared Function GetLunchColor() As Color

    End Function

    Public Shared Function GetRingerSpeed() As Integer

    End Function

    Public Shared ReadOnly Property AppIniFile As String
        Get
        End Get
    End Property
    Public Shared ReadOnly Property AppRootPath As String
        Get
            ' Gives the folder of the assembly that defines Utility, not the working directory, so
            ' paths built on it stay the same whatever directory the process starts in.
            Return IO.Path.GetDirectoryName(GetType(Utility).Assembly.Location)
        End Get
    End Property
    Public Shared ReadOnly Property Debug As Boolean
        Get
        End Get
    End Property
    Public Shared ReadOnly Property Logfile As String
        Get
        End Get
    End Property
End Class
