''' <summary>
''' Interface description for Base Station simulators
''' </summary>
Public Interface IBaseStationSimulator

    ''' <summary>
    ''' Raised by an implementation to report a failure as text; a caller receives it only after
    ''' attaching a handler with AddHandler or through a WithEvents field.
    ''' </summary>
    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)

    Function Initialize() As Boolean
    Function Reset() As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean
    ReadOnly Property ShortName() As String
    Property Configuration() As String
    Property CorrectionFactorTx() As Double
    Property CorrectionFactorRx() As Double
    Property CombinedTxRx() As Boolean
    Property GPRS() As Boolean
    Property EDGE() As Boolean
    Property InputConnector() As InputConnector
    Property OutputConnector() As OutputConnector

    Function MoCall(ByVal Mode As WirelessTechnology, ByVal MsTransmitFrequency As Double) As Boolean
    ''' <summary>
    ''' MtCall takes its own GPRS and EDGE arguments, and the GPRS and EDGE properties declared
    ''' above carry flags of the same names, so a caller has two places that hold these settings.
    ''' </summary>
    Function MtCall(ByVal Mode As WirelessTechnology, ByVal MsTransmitFrequency As Double, ByVal GPRS As Boolean, ByVal EDGE As Boolean) As Boolean
    Function ChangeChannel(ByVal NewTxFrequency As Double) As Boolean
    Function TerminateCall() As Boolean
    Function GetFrequencyBand(ByVal TxFrequency As Double) As FrequencyBand
    Function InitializeTechnology() As Boolean
    Function BaseStationSignal(ByVal Mode As WirelessTechnology, ByVal BsTransmitFrequency As Double, ByVal BsSignalStrengh As Double, ByVal BSIC As String, ByVal SwitchedOn As Boolean) As Boolean
    ''' <summary>
    ''' CheckAndAdjustAttenuation is a Sub, so it reports no result directly, unlike the Boolean
    ''' functions around it.
    ''' </summary>
    Sub CheckAndAdjustAttenuation(ByVal RxOnly As Boolean)
    Function ConfigureBerMeasurement(ByVal Mode As WirelessTechnology, ByVal BsTransmitFrequency As Double) As Boolean

    ''' <summary>
    ''' BssState, DynamicAttenuationSupported, Simulated and NumberOfUplinkSlots are read-only, so a
    ''' caller can query them but cannot set them through this interface.
    ''' </summary>
    ReadOnly Property BssState() As BaseStationState
    ReadOnly Property DynamicAttenuationSupported() As Boolean
    ReadOnly Property Simulated() As Boolean
    Property CurrentTechnology() As WirelessTechnology
    Property FrequencyBand() As FrequencyBand
    Property TrafficChannelLevel() As Double
    ReadOnly Property NumberOfUplinkSlots() As Integer
    ''' <summary>
    ''' BER is ByRef, so the measured value is written back into the caller's variable, and the
    ''' Boolean return is separate from it.
    ''' </summary>
    Function BerMeasurement(ByVal Mode As WirelessTechnology, ByVal NumberOfBits As Long, ByRef BER As Double) As Boolean
    ''' <summary>
    ''' Sensitivity is ByRef in the same way, so the level found by the search comes back in the
    ''' caller's variable while the function returns a Boolean.
    ''' </summary>
    Function BerSearch(ByVal Mode As WirelessTechnology, ByVal StartLevel As Double, ByVal NumberOfBits As Long, ByVal Target As Double, ByRef Sensitivity As Double) As Boolean
End Interface
