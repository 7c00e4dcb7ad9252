' Decides whether two identifier lists match by comparing their hashed values. The lists must have
' equal counts, and every hash in the second list must occur somewhere in the first.
Imports License.Common
Imports StringProvider

Namespace IdentifierComparison
    Friend Class IdentifierListComparer
        Implements IdentifierComparison.IIdentifierComparer
        Public Function MatchesIdentifiers(ByVal identifiers As IList(Of InstallIdentifier), ByVal otherIdentifiers As IList(Of InstallIdentifier)) As Boolean Implements IdentifierComparison.IIdentifierComparer.MatchesIdentifiers
            If (otherIdentifiers Is Nothing) Then Throw New ArgumentNullException(StringLookup.c3cEDgKntK(4796))
            If (identifiers Is Nothing) Then Throw New ArgumentNullException(StringLookup.c3cEDgKntK(4840))

            ' Equal counts plus membership is not a multiset check: {A, A, B} against {A, B, B}
            ' passes. Two empty lists match.
            If (identifiers.Count <> otherIdentifiers.Count) Then Return False


            Dim hashes As New List(Of String)

            For Each identifier As InstallIdentifier In identifiers
                hashes.Add(identifier.HashedValue)
            Next


            For Each otherIdentifier As InstallIdentifier In otherIdentifiers
                ' Each lookup scans the whole hash list, so the check costs about n times m
                ' comparisons.
                If Not hashes.Contains(otherIdentifier.HashedValue) Then Return False
            Next

            Return True
        End Function
    End Class
End Namespace
