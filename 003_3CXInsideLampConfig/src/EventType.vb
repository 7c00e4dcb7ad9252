''' <summary>
''' Distinguishes insertion from removal events, with underlying integer values 0 and 1.
''' </summary>
Public Enum EventType
    Insertion = 0
    Removal = 1
End Enum
