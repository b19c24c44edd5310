''' <summary>
''' Declares what a step attenuator driver offers. It has the same lifecycle functions,
''' Configuration call and ErrorOccurred/CommandDone events as the other instrument interfaces. On
''' top of those it has one read-write Double Attenuation value and a Simulated flag.
''' </summary>
Public Interface IStepAttenuator

#Region " Public Events "
    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)
#End Region

    Function Initialize() As Boolean
    Function Reset() As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean
    ReadOnly Property ShortName() As String
    Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String)

    ''' <summary>
    ''' Define Rf Attenuation 
    ''' </summary>
    Property Attenuation() As Double          'ATT?
    ReadOnly Property Simulated() As Boolean



End Interface
