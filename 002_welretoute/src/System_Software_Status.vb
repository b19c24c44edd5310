''' <summary>
''' Two-state flag telling whether the system software is idle or busy.
''' </summary>
Public Enum System_Software_Status
    IDLE = 0
    BUSY = 1
End Enum
