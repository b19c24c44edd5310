''' <summary>
''' Interface description for Positioner drivers
''' </summary>
Public Interface IPositioner

    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)

    Function Initialize() As Boolean
    Function Reset() As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean
    ReadOnly Property ShortName() As String
    ''' <summary>
    ''' This Configuration takes no RF port type, only the IO type and configuration string, unlike
    ''' the analyzer and signal generator versions.
    ''' </summary>
    Sub Configuration(ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String)
    ''' <summary>
    ''' Angle is read-write, while DefineCurrentPosition sets a Position value through a separate
    ''' Boolean call.
    ''' </summary>
    Property Angle() As Double
    ReadOnly Property Simulated() As Boolean
    Function DefineCurrentPosition(ByVal Position As Double) As Boolean
    Function WritetoInstrument(ByVal WriteString As String) As Boolean

End Interface
