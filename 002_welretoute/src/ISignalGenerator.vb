''' <summary>
''' Interface description for Signal Generators drivers
''' </summary>

Public Interface ISignalGenerator

    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)

    Function Initialize() As Boolean
    Function Reset() As Boolean

    ''' <summary>
    ''' modulation types
    ''' </summary>
    ''' <remarks></remarks>
    Enum ModulationInterference
        None
        Pi4DQPSK
        EightDPSK
        GFSK
        GFSK_LE
        GFSK_LE2M
    End Enum

    ''' <summary>
    ''' method to set LE enable or disable
    ''' </summary>
    ''' <param name="LEncoded">LE enable or disabled</param>
    ''' <returns>true if no error occured else false</returns>
    ''' <remarks></remarks>
    Function setEDR(ByVal LEncoded As bt_edr_base.LECoded) As Boolean

    ''' <summary>
    ''' set BlueTooth Enhanced Data Rate (EDR = 8DPSK or Pi4DQPSK) modulation on or off.
    ''' </summary>
    ''' <param name="status">true: ON, false: OFF</param>
    ''' <returns>true if successfully written to the instrument (acknowledged) and no error occured
    ''' </returns>
    ''' <remarks></remarks>
    Function DMSwitchOn(ByVal status As Boolean) As Boolean

    ''' <summary>
    ''' Symbolrate is an Integer, so fractional rates cannot be passed through this member.
    ''' </summary>
    Function DMSetSymbolrate(ByVal Symbolrate As Integer) As Boolean

    Function DMPayloadPattern(ByVal Pattern As String) As Boolean

    Function DMControlState(ByVal State As Boolean) As Boolean

    ''' <summary>
    ''' The overloads differ only in the standard string. Callers pick one by the number of
    ''' arguments.
    ''' </summary>
    Function DMSetStandartParameter() As Boolean

    Function DMSetStandartParameter(ByVal standard As String) As Boolean

    Function DMModulation(ByVal modulation As ISignalGenerator.ModulationInterference) As Boolean

    Function WriteToInstrument(ByVal WriteString As String) As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean
    ''' <summary>
    ''' The RefFrequency overloads match those of ISignalAnalyzer and IBluetoothTester, so code can
    ''' call any of the three the same way.
    ''' </summary>
    Function RefFrequency(ByVal Reference As String) As Boolean
    Function RefFrequency(ByVal Reference As String, ByVal Frequency As Integer) As Boolean
    ReadOnly Property ShortName() As String
    Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String)
    ''' <summary>
    ''' RfOn, Frequency and Amplitude are read-write. Reading back a value depends on the
    ''' implementing driver.
    ''' </summary>
    Property RfOn() As Boolean
    Property Frequency() As Double
    Property Amplitude() As Double
    ReadOnly Property Simulated() As Boolean

End Interface
