' Merges the identifiers of several child finders into one list, asking each finder in its stored
' order and skipping any finder that returns Nothing.
Namespace CompositeFinders
    Friend Class CompositeIdentifierFinder
        Inherits IdentifierFinders.IdentifierFinderBase
        Private _finders As IList(Of License.ClientSide.IIdentifierFinder)
        ''' <summary>
        ''' The finders are copied into a new list, so later changes to the caller's list don't
        ''' change which finders run.
        ''' </summary>
        Public Sub New(ByVal finders As IList(Of License.ClientSide.IIdentifierFinder))
            Dim finderList As New List(Of License.ClientSide.IIdentifierFinder)()
            finderList.AddRange(finders)
            _finders = finderList
        End Sub
        ''' <summary>
        ''' Identifiers is not cleared here, so each call appends to whatever earlier calls
        ''' gathered.
        ''' </summary>
        Public Overrides Sub CollectIdentifiers()
            For Each finder As License.ClientSide.IIdentifierFinder In _finders

                Dim found As IList(Of License.Common.InstallIdentifier) = finder.GetIdentifiers()
                If found IsNot Nothing Then
                    Identifiers.AddRange(found)
                End If
            Next

        End Sub
    End Class
End Namespace
