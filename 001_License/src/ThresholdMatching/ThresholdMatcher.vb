' Decides whether two identifier lists share at least Threshold hashed values. It counts hashes
' from the second list that also occur in the first and stops as soon as the count reaches
' Threshold. Unlike IdentifierListComparer, the list lengths don't matter.
Imports License.Common
Imports StringProvider

Namespace ThresholdMatching
    Friend Class ThresholdMatcher
        Implements IdentifierComparison.IIdentifierComparer
        Private _threshold As Integer
        Public Sub New(ByVal minimumMatches As Integer)
            Threshold = minimumMatches
        End Sub
        Public Property Threshold() As Integer
            Get
                Return _threshold
            End Get
            Set(ByVal value As Integer)
                _threshold = value
            End Set
        End Property
        Public Function MatchesIdentifiers(ByVal identifiers As IList(Of InstallIdentifier), ByVal otherIdentifiers As IList(Of InstallIdentifier)) As Boolean Implements IdentifierComparison.IIdentifierComparer.MatchesIdentifiers
            If (otherIdentifiers Is Nothing) Then Throw New ArgumentNullException(StringLookup.c3cEDgKntK(4796))
            If (identifiers Is Nothing) Then Throw New ArgumentNullException(StringLookup.c3cEDgKntK(4840))


            Dim hashes As New List(Of String)

            For Each identifier As InstallIdentifier In identifiers
                hashes.Add(identifier.HashedValue)
            Next

            Dim matchCount As Integer = 0

            ' Example with Threshold 2, first list {A, B, C} and second list {B, D, C}: B makes 1,
            ' D is skipped, and C makes 2, so True is returned. Duplicates in the second list
            ' count each time, so {A, A} matches {A}.
            For Each otherIdentifier As InstallIdentifier In otherIdentifiers
                If hashes.Contains(otherIdentifier.HashedValue) Then
                    matchCount += 1
                    ' The threshold is checked only after a match, so a Threshold of zero or less
                    ' still needs one shared hash, and an empty second list never matches.
                    If matchCount >= Threshold Then Return True
                End If
            Next

            Return False
        End Function
    End Class
End Namespace
