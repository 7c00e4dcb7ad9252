' Stand-in for the blink(1) USB lamp and its driver, a device that is not here. A lamp counts as
' plugged in while the environment variable BLINK1_STATE_FILE names a file: each command then
' writes what the lamp now shows as one line to standard output and into that file.
Namespace _3CXInside.Blink1

    Public Class Blink1
        Implements IDisposable

        Public Const StateFileVariable As String = "BLINK1_STATE_FILE"

        Public Function Detect() As Boolean
            Return Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable(StateFileVariable))
        End Function

        ''' <summary>
        ''' Shows the colour on lamp id; times is how often it blinks, -1 for as long as it is shown.
        ''' </summary>
        Public Sub Blink(ByVal id As Integer, ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer, ByVal times As Integer)
            Show(String.Format("blink(1) {0}: rgb({1},{2},{3}) times {4}", id, red, green, blue, times))
        End Sub

        Public Sub Off()
            Show("blink(1): off")
        End Sub

        Private Sub Show(ByVal state As String)
            If Detect() Then
                Console.WriteLine(state)
                IO.File.WriteAllText(Environment.GetEnvironmentVariable(StateFileVariable), state & Environment.NewLine)
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
