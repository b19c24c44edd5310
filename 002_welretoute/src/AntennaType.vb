''' <summary>
''' Two antenna orientations stored as a byte: horizontal is 0 and vertical is 1.
''' </summary>
Public Enum AntennaType As Byte
    atHORIZONTAL = 0
    atVERTICAL = 1
End Enum
