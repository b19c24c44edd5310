''' <summary>
''' Serializable payload patterns and link protocols, plus a record that pairs a Payload with its
''' hex code kept as a String.
''' </summary>
<Serializable()> _
Public Enum Payload As Byte
    PRBS9 = 0
    FOURONES_FOURZEROS = 1
    ONEZERO_ONEZERO = 2
    PRBS15 = 3
    ALLONE = 4
    ALLZERO = 5
    FOURZEROS_FOURONES = 6
    ZEROONE_ZEROONE = 7
    DEFAULTPAYLOAD = 8

End Enum

<Serializable()> _
Public Enum PROTOCOL
    HCI = 0
    TWOWIRE = 1
End Enum

<Serializable()> _
Public Structure cHciPayLoadHexCode
    Public payloadType As Payload
    Public payloadHexCode As String
End Structure
