''' <summary>
''' Three base station states stored in one byte: off 0, idle 1, connected 2.
''' </summary>
Public Enum BaseStationState As Byte
    bsOFF = 0
    bsIDLE = 1
    bsCONNECTED = 2
End Enum
