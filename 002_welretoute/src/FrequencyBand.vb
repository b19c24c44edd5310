''' <summary>
''' Four cellular bands as byte values 0 to 3, in the order declared.
''' </summary>
Public Enum FrequencyBand As Byte
    GSM900 = 0
    DCS1800 = 1
    PCS1900 = 2
    GSM850 = 3
End Enum
