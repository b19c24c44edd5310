''' <summary>
''' Declares what a switch unit driver offers. Besides the shared lifecycle functions and events, it
''' has functions that each select a named RF routing, such as the direct pass or either or both
''' interferers, and return a Boolean status.
''' </summary>
Public Interface ISwitchUnit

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
    Function Activate_direct_pass() As Boolean
    Function Activate_low_frequencies_Interferer() As Boolean
    Function Activate_low_frequencies_Interferer_with_low_pass_filter() As Boolean
    Function Activate_high_frequencies_Interferer() As Boolean
    Function Activate_both_Interferers() As Boolean

#Region "Public Interface Properties"
    ReadOnly Property ShortName() As String
    Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String)
    ReadOnly Property Simulated() As Boolean
    ''' <summary>
    ''' Gives direct control of a single relay by number and Integer position, alongside the named
    ''' routing functions. The Boolean reports success.
    ''' </summary>
    Function SetRelays(ByVal RelayNumber As Integer, ByVal Position As Integer) As Boolean

#End Region

End Interface
