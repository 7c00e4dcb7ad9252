' Runs one fixed WMI query through QueryWmi and stores each distinct returned value as an
' InstallIdentifier with one fixed name. Earlier results are cleared before adding, so no values
' means an empty list.
Imports License.Common
Imports StringProvider

Namespace WmiQueryFinders
    Friend Class WmiQueryFinder
        Inherits IdentifierFinders.IdentifierFinderBase
        Private _query As String = StringLookup.c3cEDgKntK(5240)

        Public Overrides Sub CollectIdentifiers()
            Dim values As List(Of String) = QueryWmi(_query)
            Identifiers.Clear()

            Dim identifier As InstallIdentifier
            For Each value As String In values
                identifier = New InstallIdentifier(StringLookup.c3cEDgKntK(5572), value)
                Identifiers.Add(identifier)
            Next

        End Sub
    End Class
End Namespace
