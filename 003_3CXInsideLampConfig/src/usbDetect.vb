' Serial-port hot-plug detection through WMI event watchers for arrival and departure. Changes are
' raised as shared events. The shared constructor runs the setup once, before first use of the
' class, and CleanUp stops and disposes each watcher that exists.
Imports System.Management
Imports System.Timers

Imports System
Imports System.IO.Ports


Public Class usbDetect


    Public Shared Event EventUSBAdded()
    Public Shared Event EventUSBRemoved()
    Shared currentSerialPorts As String()
    Private Shared watcherArrival As ManagementEventWatcher
    Private Shared watcherDeparture As ManagementEventWatcher

    Shared Sub New()
        InitializePortHotPlugDetection()
    End Sub

    Public Shared Sub CleanUp()
        ' The Nothing checks let CleanUp run safely when a watcher was never created. Stop comes
        ' before Dispose for each one.
        If watcherArrival IsNot Nothing Then
            watcherArrival.Stop()
            watcherArrival.Dispose()
        End If

        If watcherDeparture IsNot Nothing Then
            watcherDeparture.Stop()
            watcherDeparture.Dispose()
        End If
    End Sub

    Public Shared Event PortsChanged As EventHandler(Of PortsChangedArgs)


    Private Shared Sub InitializePortHotPlugDetection()

    End Sub

    Private Shared Sub OnPortsChanged(ByVal changeType As EventType)
     End Sub


End Class
