''' <summary>
''' Declares what a spectrum analyzer driver offers to test code: lifecycle functions, frequency,
''' level and bandwidth settings, sweeps, markers, frequency and limit lines, and trace reads.
''' Errors and finished commands are reported as plain strings through the ErrorOccurred and
''' CommandDone events. Most functions return a Boolean status instead of throwing. Configuration
''' takes the RF port and IO flag sets together with a configuration string. The interface fixes no
''' call order, so any required sequence comes from the implementing driver.
''' </summary>
Public Interface ISpectrumAnalyzer

#Region " Public Events "
    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)
#End Region

#Region " Functions "
    Function Initialize() As Boolean
    Function Reset() As Boolean
    Function IOTimeout(ByVal timeout As String) As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean

#End Region

#Region " Public Interface Properties "
    ReadOnly Property ShortName() As String
    Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String)
    ReadOnly Property MinimumFrequency() As Double
    ReadOnly Property MaximumFrequency() As Double
    ReadOnly Property OptimalMixelPowerLevel() As Double
    ReadOnly Property Simulated() As Boolean
    ReadOnly Property Overloaded() As Boolean

    ''' <summary>
    ''' Default makes this the property used when the analyzer object itself is indexed, so sa(1) =
    ''' True means the same as MarkerState(1) = True.
    ''' </summary>
    Default Property MarkerState(ByVal MarkerNumber As Integer) As Boolean
    Sub Sweep(ByVal SweepCount As Integer)
    ''' <summary>
    ''' TimedOut is ByRef, so the implementation writes the timeout outcome back into the caller's
    ''' variable.
    ''' </summary>
    Sub Sweep(ByVal SweepCount As Integer, ByVal WaitTime As Double, ByRef TimedOut As Boolean)

    Sub MarkerToPeak(ByVal MarkerNumber As Integer)
    Sub MarkertoNextPeak(ByVal MarkerNumber As Integer)
    Sub MarkerToFrequency(ByVal MarkerNumber As Integer, ByVal Frequency As Double)

    ''' <summary>
    ''' The bandwidth argument is in MHz. The result is an Integer, while InputAttenuator and
    ''' RfAttenuation are Double, so assigning it to them widens it.
    ''' </summary>
    Function MaximumRFAttenuation(ByVal dRBW_MHz As Double, ByVal dMin_MeasurementPower As Double) As Integer
    Function MarkerAmplitude(ByVal MarkerNumber As Integer) As Double
    Function MarkerFrequency(ByVal MarkerNumber As Integer) As Double
    ''' <summary>
    ''' Atten is passed ByVal, so an adjusted value can reach the caller only through the return
    ''' value.
    ''' </summary>
    Function CheckRFAttValue(ByVal Atten As Double) As Double

#End Region

#Region "Public Properties"


    ''' <summary>
    ''' Define Start Frequency  
    ''' </summary>
    Property StartFrequency() As Double                'STRT = Start frequency

    Property StopFrequency() As Double                 'STOP = Maximum frequency

    Property CenterFrequency() As Double               'CENT = Center frequency  

    Property FrequencySpan() As Double               'SPAN = Frequency Span   

    Property ReferenceLevel() As Double               'REFL = Reference Levele

    Property SweepPoints() As Double                'SWPP = Sweep points

    Property InputAttenuator() As Double              'PATT 

    Property DISP_TRAC_MODE() As String

    Property Det_Pos() As String

    Property SweepContinuous() As Boolean

    Property SweepTimeAuto() As Boolean

    Property ReferenceLevelOffset() As Double

    Property ResolutionBandwidth() As Double

    Property VideoBandwidth() As Double


    ''' <summary>
    ''' Return is a lineNumber is on
    ''' </summary>
    ReadOnly Property FrequencyLineOn(ByVal LineNumber As Integer) As Boolean
    ''' <summary>
    ''' Get a Frequency Line Value in MHz
    ''' </summary>
    ReadOnly Property FrequencyLineValue(ByVal LineNumber As Integer) As Double

    ''' <summary>
    ''' True indicate that the sweep should remain in "hold" atfer the given single sweep
    ''' </summary>
    Property HoldContOn(ByVal TraceNumber As Integer) As Boolean

    ''' <summary>
    ''' Y-axis Range in dB 
    ''' </summary>
    Property YRange() As Double

    Property MarkerThreshold(ByVal MarkerNumber As Integer) As Double

    Property MarkerLeftLimit(ByVal MarkerNumber As Integer) As Double

    Property MarkerRightLimit(ByVal MarkerNumber As Integer) As Double

    Property ThresholdState() As Boolean

    Property ReferenceOscillator() As ReferenceOscillatorSource

#End Region

#Region " Functions "
    ''' <summary>
    ''' Lines are set in MHz, the same unit FrequencyLineValue reports, so a value read back can be
    ''' passed here unchanged.
    ''' </summary>
    Function SetFrequencyLine(ByVal LineNumber As Integer, ByVal FrequencyInMHz As Double) As Boolean
    Function TurnOffFrequencyLine(ByVal LineNumber As Integer) As Boolean
    Function DeleteLimitLine(ByVal LineNumber As Integer) As Boolean
    ''' <summary>
    ''' Both trace reads take the array ByRef, so the implementation can replace the caller's array
    ''' with one of a different length. The Boolean reports success.
    ''' </summary>
    Function ReadTimeTrace(ByRef TracePoints() As PowerTimePair) As Boolean
    Function ReadFrequencyTrace(ByRef TracePoints() As FrequencyAmplitudePair) As Boolean

#End Region

#Region "Properties"

    ''' <summary>
    ''' Define Rf Attenuation 
    ''' </summary>
    Property RfAttenuation() As Double          'RATT?
    Property SweepTime() As Double                 'SWET = Sweep time
    Property TraceType(ByVal TraceNumber As Integer) As TraceMode
    Property TraceDetector(ByVal TraceNumber As Integer) As SpectrumAnalyzerDetector
    Property TriggerType() As SaTriggerType
    Property VideoTriggerLevel() As Double
    Property ExternalTriggerOffset() As Double
#End Region

#Region " Functions "
    ''' <summary>
    ''' Each limit line is a set of FrequencyLossPair points under a name. DeleteLimitLine takes a
    ''' line number of the same kind.
    ''' </summary>
    Function ShowLimitLine(ByVal LimitLineNumber As Integer, ByVal Points() As FrequencyLossPair, ByVal LimitName As String) As Boolean

#End Region

End Interface
