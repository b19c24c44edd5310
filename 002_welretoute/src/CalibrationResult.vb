''' <summary>
''' The outcome of a calibration as a byte: passed, failed or not available.
''' </summary>
Public Enum CalibrationResult As Byte
    crPASSED = 0
    crFAILED = 1
    crNOTAVAILABLE = 2
End Enum
