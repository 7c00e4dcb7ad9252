' Collects install identifiers by passing a fixed code string to the inherited QueryWmi, then
' wrapping each returned string as a "SureKey" InstallIdentifier in the inherited Identifiers
' list.
Imports License.Common

Namespace InstallIdentifiers
Friend Class InstallIdentifierLoader
    Inherits IdentifierFinders.IdentifierFinderBase

    Private SureKeyCode As String = "AK6GA-LLWAE-CCOSA-7B255-3FFWX-SC87G-JW3ED-U6ECT-FC35F"

    Public Overrides Sub CollectIdentifiers()
        Dim SureKeys As List(Of String) = Me.QueryWmi(SureKeyCode)

        ' The list is cleared only after the query returns, so each call replaces the earlier
        ' results instead of adding to them.
        Me.Identifiers.Clear()

        For Each key As String In SureKeys
            Dim idfr As New InstallIdentifier("SureKey", key)
            Me.Identifiers.Add(idfr)
        Next

    End Sub

End Class
End Namespace
