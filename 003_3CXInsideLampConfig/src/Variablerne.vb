''' <summary>
''' Lamp commands through the program's lamp object, FrmMain.blink1.
''' </summary>
Public Class Variablerne

    ''' <summary>
    ''' Lights lamp id in the colour for as long as it is shown.
    ''' </summary>
    Public Shared Sub BlinkLamp(ByVal id As Integer, ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer)
        FrmMain.blink1.Blink(id, red, green, blue, -1)
    End Sub

End Class
