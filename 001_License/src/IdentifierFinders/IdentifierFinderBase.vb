' Base for identifier finders. A subclass fills the shared Identifiers list in CollectIdentifiers,
' and GetIdentifiers runs that step and returns a copy of the list. QueryWmi gives subclasses one
' helper that turns a WMI query into distinct, trimmed, non-empty strings.
Imports License.Common
Imports StringProvider

Namespace IdentifierFinders
    Friend MustInherit Class IdentifierFinderBase
        Implements License.ClientSide.IIdentifierFinder

        Private _identifiers As New List(Of InstallIdentifier)

#Region "IIdentifierFinder"
        Public ReadOnly Property Name() As String Implements License.ClientSide.IIdentifierFinder.Name
            Get
                ' Uses the runtime type name, so each subclass reports its own class name.
                Return Me.GetType().Name
            End Get
        End Property
        Public ReadOnly Property Identifiers() As List(Of InstallIdentifier)
            Get
                Return _identifiers
            End Get
        End Property
        Public Function GetIdentifiers() As IList(Of InstallIdentifier) Implements License.ClientSide.IIdentifierFinder.GetIdentifiers
            Dim result As New List(Of InstallIdentifier)
            CollectIdentifiers()
            ' The result is copied into a new list, so callers can't change the finder's internal
            ' list through it.
            result.AddRange(Identifiers)

            Return result
        End Function
#End Region

        Public MustOverride Sub CollectIdentifiers()

        Protected Friend Function QueryWmi( _
            ByVal query As String) _
            As List(Of String)
            ' The property to read is the text from index 7 up to the first case-insensitive match
            ' of StringLookup entry 5234. If that match is at index 15, the name is characters 7
            ' to 14. This line runs outside the Try, so a query without that text makes Substring
            ' throw to the caller.
            Dim propertyName As String = query.Substring(7, query.IndexOf(StringLookup.c3cEDgKntK(5234), 7, StringComparison.OrdinalIgnoreCase) - 7)

            Dim values As New List(Of String)
            ' If the search itself fails, the values gathered so far are returned, possibly none.
            Try

                Using searcher As New System.Management.ManagementObjectSearcher(query)
                    Using results As System.Management.ManagementObjectCollection = searcher.Get()
                        For Each managementObject As System.Management.ManagementObject In results
                            Try
                                ' A missing property or a Nothing value throws here, and only that
                                ' object is skipped.
                                Dim value As String = managementObject(propertyName).ToString().Trim()
                                If (value.Length > 0) Then
                                    ' Duplicates are dropped, and values keep the order in which
                                    ' they were first seen.
                                    If Not values.Contains(value) Then
                                        values.Add(value)
                                    End If
                                End If
                            Catch
                                ' ignore if fail
                            End Try
                        Next

                    End Using
                End Using
            Catch
            End Try

            Return values
        End Function
    End Class
End Namespace
