' Collects identifiers from a primary WMI query and, only when that query yields no usable values,
' from a second query. Values from either query are stored under the same identifier name, so
' callers can't tell which query supplied them.
Imports License.Common
Imports StringProvider

Namespace HardwareIdentifiers
    Friend Class FallbackIdentifierFinder
        Inherits IdentifierFinders.IdentifierFinderBase
        Private _primaryQuery As String = StringLookup.c3cEDgKntK(4882)
        Private _fallbackQuery As String = StringLookup.c3cEDgKntK(5036)
        Public Overrides Sub CollectIdentifiers()
            Dim values As List(Of String) = QueryWmi(_primaryQuery)
            ' The list is cleared after querying and before adding, so each call replaces the
            ' previous result instead of appending to it.
            Identifiers.Clear()

            Dim identifier As InstallIdentifier
            For Each value As String In values
                identifier = New InstallIdentifier(StringLookup.c3cEDgKntK(5210), value)
                Identifiers.Add(identifier)
            Next
            If Identifiers.Count = 0 Then
                values = QueryWmi(_fallbackQuery)
                For Each value As String In values
                    identifier = New InstallIdentifier(StringLookup.c3cEDgKntK(5210), value)
                    Identifiers.Add(identifier)
                Next
            End If

        End Sub
    End Class
End Namespace
