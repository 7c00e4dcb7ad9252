Imports System.Globalization
Imports System.Resources

Namespace Language

    ''' <summary>
    ''' The interface texts of Language/Strings.resx (English), Strings.da.resx and Strings.de.resx,
    ''' in the culture the language combo sets as the default thread culture; English where none is
    ''' set or a text is not translated.
    ''' </summary>
    Public Class ThreadingLanguage

        Private Shared ReadOnly Texts As New ResourceManager("_3CX_InsideLampConfig.Strings", GetType(ThreadingLanguage).Assembly)

        Public Shared Function GetString(ByVal name As String) As String
            Return Texts.GetString(name, If(CultureInfo.DefaultThreadCurrentCulture, CultureInfo.InvariantCulture))
        End Function

    End Class

End Namespace
