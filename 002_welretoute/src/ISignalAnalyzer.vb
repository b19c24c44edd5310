''' <summary>
''' An interface description for all Signal Analyzer drivers
''' </summary>
''' <remarks></remarks>
Public Interface ISignalAnalyzer

    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)

    ''' <summary>
    ''' Initialize the specific instrument(no HW Reset is made) 
    ''' </summary>
    ''' <returns> Value True or False, according to the result of the procedure.</returns>
    ''' <remarks>
    ''' Standard UTE layers used in this module are:
    ''' </remarks>
    Function Initialize() As Boolean

    ''' <summary>
    ''' Hardware Reset is made before Initialize() is called
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Reset() As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean
    ''' <summary>
    ''' ErrorString is ByRef, so a reason for failure can come back in the caller's variable
    ''' alongside the Boolean result.
    ''' </summary>
    Function AutomaticRefLevel(ByRef ErrorString As String) As Boolean
    Function GetMaxTraceSamples() As Integer
    ''' <summary>
    ''' IData and QData are ByRef arrays that the implementation can replace with filled ones;
    ''' frequency, modulation and ErrorString are ByRef Strings that can also carry values back,
    ''' while iPowerClass is input only.
    ''' </summary>
    Function GetIQData(ByRef IData() As Single, ByRef QData() As Single, ByRef frequency As String, ByRef modulation As String, ByVal iPowerClass As Integer, ByRef ErrorString As String) As Boolean
    Sub DisplayUpdate(ByVal switch As String)
    Function IOTimeout(ByVal timeout As String) As Boolean
    ReadOnly Property ShortName() As String
    Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String)
    ReadOnly Property MinimumFrequency() As Double
    ReadOnly Property MaximumFrequency() As Double
    ReadOnly Property OptimalMixelPowerLevel() As Double
    ReadOnly Property Simulated() As Boolean
    Sub Sweep(ByVal SweepCount As Integer)
    Sub MarkerToPeak(ByVal MarkerNumber As Integer)
    Sub MarkerToFrequency(ByVal MarkerNumber As Integer, ByVal Frequency As Double)
    ''' <summary>
    ''' Takes the resolution bandwidth and minimum measurement power as Doubles but returns an
    ''' Integer attenuation.
    ''' </summary>
    Function MaximumRFAttenuation(ByVal dRBW_MHz As Double, ByVal dMin_MeasurementPower As Double) As Integer
    Function MarkerAmplitude(ByVal MarkerNumber As Integer) As Double
    Function MarkerFrequency(ByVal MarkerNumber As Integer) As Double
    Function CheckRFAttValue(ByVal Atten As Double) As Double
    ''' <summary>
    ''' RefFrequency is overloaded without the Overloads keyword, which interfaces permit; the
    ''' second form adds an Integer Frequency.
    ''' </summary>
    Function RefFrequency(ByVal Reference As String) As Boolean
    Function RefFrequency(ByVal Reference As String, ByVal Frequency As Integer) As Boolean
    Property StartFrequency() As Double
    Property StopFrequency() As Double
    Property CenterFrequency() As Double
    Property FrequencySpan() As Double
    Property ReferenceLevel() As Double
    Property SweepPoints() As Double
    Property InputAttenuator() As Double
    Property DISP_TRAC_MODE() As String
    Property Det_Pos() As String
    Property SweepContinuous() As Boolean
    Property SweepTimeAuto() As Boolean
    Property ReferenceLevelOffset() As Double
    Property ResolutionBandwidth() As Double
    Property VideoBandwidth() As Double
    Default ReadOnly Property FrequencyLineOn(ByVal LineNumber As Integer) As Boolean
    ''' <summary>
    ''' Uses the same line index as FrequencyLineOn but is not the default, so it must be named
    ''' explicitly.
    ''' </summary>
    ReadOnly Property FrequencyLineValue(ByVal LineNumber As Integer) As Double
    ''' <summary>
    ''' HoldContOn, TraceDetector and TraceType are indexed by trace number and are read-write, so
    ''' each trace holds its own setting.
    ''' </summary>
    Property HoldContOn(ByVal TraceNumber As Integer) As Boolean
    Property TriggerHoldOff() As Double
    Property TraceDetector(ByVal TraceNumber As Integer) As SpectrumAnalyzerDetector
    Function SetFrequencyLine(ByVal LineNumber As Integer, ByVal FrequencyInMHz As Double) As Boolean
    Function TurnOffFrequencyLine(ByVal LineNumber As Integer) As Boolean
    Function DeleteLimitLine(ByVal LineNumber As Integer) As Boolean
    ''' <summary>
    ''' The trace readers take ByRef arrays, so an implementation can return arrays of any length,
    ''' sized to the trace it reads.
    ''' </summary>
    Function ReadTimeTrace(ByRef TracePoints() As PowerTimePair) As Boolean
    Function ReadFrequencyTrace(ByRef TracePoints() As FrequencyAmplitudePair) As Boolean
    Function ReadFskTrace(ByRef TracePoints() As FskTimePair) As Boolean
    ''' <summary>
    ''' Takes the packet type as a String and returns the sweep time as a Double.
    ''' </summary>
    Function AdjSweepTime(ByVal PacketType As String) As Double
    Sub TestCaseDelay(ByVal t As Single)
    Property RfAttenuation() As Double
    Property SweepTime() As Double
    Property TraceType(ByVal TraceNumber As Integer) As TraceMode
    Property TriggerDelay(ByVal PacketType As String) As Double
    ''' <summary>
    ''' TriggerDelay is an overloaded indexed property; the second form adds an UnModulatedPart
    ''' index to the packet type.
    ''' </summary>
    Property TriggerDelay(ByVal PacketType As String, ByVal UnModulatedPart As Integer) As Double
    Property TriggerType() As SaTriggerType
    Property VideoTriggerLevel() As Double
    Property ExternalTriggerOffset() As Double
    Property ReferenceSource() As SaReferenceSource
    Property InstrumentMode() As SaAnalyzerMode
    Property DigitalDemodulationType() As SaDigitalModulation
    Property SymbolRate() As Double
    Property TestSignalInputFilter() As SaInputFilter
    Property ReferenceSignalInputFilter() As SaInputFilter
    Property FilterAlpha() As Double
    Property FskReferenceDeviation() As Double
    Property NormalizeUnitCircle() As Boolean
    Property FrameLength() As Double
    Property ResultLength() As Double
    Property FindBurst() As Boolean
    Property MemorySize() As Double
    Property YRange() As Double
    Property TrackingGenSourcePower() As Double
    Property TrackingGenSourceOn() As Boolean
    ''' <summary>
    ''' EnableESB, EnableOpcBit and ClearStatusBit are parameterless Subs, so they return no status
    ''' to the caller.
    ''' </summary>
    Sub EnableESB()
    Sub EnableOpcBit()
    Sub ClearStatusBit()
    ''' <summary>
    ''' Points is passed ByVal, so the limit line points can be read but the caller's array
    ''' reference cannot be replaced.
    ''' </summary>
    Function ShowLimitLine(ByVal LimitLineNumber As Integer, ByVal Points() As FrequencyLossPair, ByVal LimitName As String) As Boolean

End Interface
