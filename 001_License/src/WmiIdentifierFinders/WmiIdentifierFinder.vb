' Turns the distinct values of one fixed WMI query into identifiers under a single fixed name,
' replacing the previous list on each call. A query that returns nothing leaves the list empty.
Imports License.Common
Imports StringProvider

Namespace WmiIdentifierFinders
    Friend Class WmiIdentifierFinder
        Inherits IdentifierFinders.IdentifierFinderBase
        Private _query As String = StringLookup.c3cEDgKntK(5596)
        Public Overrides Sub CollectIdentifiers()
            Dim values As List(Of String) = QueryWmi(_query)
            Identifiers.Clear()

            Dim identifier As InstallIdentifier
            For Each value As String In values
                identifier = New InstallIdentifier(StringLookup.c3cEDgKntK(5738), value)
                Identifiers.Add(identifier)
            Next
        End Sub
    End Class
End Namespace
