''' <summary>
''' Offers a shared Log entry point with a shared lock object.
''' </summary>
Public Class LogHelper

    Private Shared LogLock As New Object()

    Public Shared Sub Log(ByVal text As String)
        End Sub

End Class
