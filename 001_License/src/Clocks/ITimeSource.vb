' Supplies the current time through a single method, so callers can obtain it from any
' implementing clock.
Imports System

Namespace Clocks
Friend Interface ITimeSource
    Function GetCurrentTime() As DateTime
End Interface
End Namespace
