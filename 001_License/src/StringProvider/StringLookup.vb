' StringLookup: the lookup of strings that this library hides from a reader (WMI queries, names,
' messages). The hidden text is not decoded and not replaced here: both members give String.Empty
' for every number, so what depends on those strings (the WMI finders) finds nothing.
Namespace StringProvider
    Friend NotInheritable Class StringLookup
        Private Sub New()
        End Sub

        Public Shared Function c3cEDgKntK(ByVal index As Integer) As String
            Return String.Empty
        End Function

        Public Shared Function GetString(ByVal index As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace
