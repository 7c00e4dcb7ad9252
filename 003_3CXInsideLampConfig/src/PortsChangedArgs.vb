' Event data carrying an EventType, built from an event type and an array of serial-port names.
Imports System

Public Class PortsChangedArgs
    Inherits EventArgs

    Private ReadOnly _eventType As EventType
    Public ReadOnly Property EventType As EventType
        Get

        End Get
    End Property


    Sub New(ByVal eventType As EventType, ByVal serialPorts As String())

    End Sub

End Class
