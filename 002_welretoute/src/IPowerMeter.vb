''' <summary>
''' Interface description for the Power Meter drivers
''' </summary>
Public Interface IPowerMeter

    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)

    Function Initialize() As Boolean
    Function Reset() As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean
    Function Zero() As Boolean
    ''' <summary>
    ''' AveragePower and VSWR return their readings directly as Double, with no separate success
    ''' flag alongside the value.
    ''' </summary>
    Function AveragePower() As Double
    Function VSWR() As Double
    ''' <summary>
    ''' Frequency is a method rather than a property, so the target can be sent but cannot be read
    ''' back through this interface.
    ''' </summary>
    Function Frequency(ByVal targetFreq_Hz As Double) As Boolean
    ReadOnly Property ShortName() As String
    Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String)
    ReadOnly Property Simulated() As Boolean

End Interface
