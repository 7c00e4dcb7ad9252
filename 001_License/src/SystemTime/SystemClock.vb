' Supplies the local machine's current time in UTC through ITimeSource, without any network call.
Namespace SystemTime
    Friend Class SystemClock
        Implements Clocks.ITimeSource
        Public Function GetCurrentTime() As DateTime Implements Clocks.ITimeSource.GetCurrentTime
            Return DateTime.UtcNow
        End Function
    End Class
End Namespace
