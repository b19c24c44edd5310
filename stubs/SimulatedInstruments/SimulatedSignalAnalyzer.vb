' Stands in for a signal analyzer driver (ISignalAnalyzer). A sweep computes a trace of 1001
' points from what the generators and the Bluetooth tester send (see SimulatedRF): with a span,
' over frequency; with zero span, over time at the center frequency, where the Bluetooth tester's
' signal shows as a burst. Frequencies and bandwidths are in MHz, levels in dBm.

Public Class SimulatedSignalAnalyzer
    Inherits SimulatedInstrumentBase
    Implements ISignalAnalyzer

    Public Event ErrorOccurred(ByVal ErrorString As String) Implements ISignalAnalyzer.ErrorOccurred
    Public Event CommandDone(ByVal InfoString As String) Implements ISignalAnalyzer.CommandDone

    Private Const POINTS As Integer = 1001
    ''' <summary>
    ''' Noise shown with no attenuation, per Hz of resolution bandwidth, in dBm.
    ''' </summary>
    Private Const NOISE_DENSITY_DBM_HZ As Double = -150
    Private Const MAX_ATTENUATION As Double = 70
    ''' <summary>
    ''' With zero span a burst starts at this part of the sweep and lasts BURST_DUTY of it.
    ''' </summary>
    Private Const BURST_START As Double = 0.1

    ''' <summary>
    ''' Trace 1, in dBm; Nothing until a sweep.
    ''' </summary>
    Private mTrace() As Double
    Private mTraceMode As TraceMode
    Private mDetector As SpectrumAnalyzerDetector
    ''' <summary>
    ''' The trace point of each marker.
    ''' </summary>
    Private ReadOnly mMarkers As New Dictionary(Of Integer, Integer)

    Public Property CenterFrequency As Double Implements ISignalAnalyzer.CenterFrequency
    Public Property FrequencySpan As Double Implements ISignalAnalyzer.FrequencySpan
    Public Property ResolutionBandwidth As Double Implements ISignalAnalyzer.ResolutionBandwidth
    ''' <summary>
    ''' VideoBandwidth, ReferenceLevel, SweepContinuous and the trigger settings below are only
    ''' stored, and Sweep reads none of them. On a real analyzer the video bandwidth smooths the
    ''' trace and the trigger sets when a sweep starts.
    ''' </summary>
    Public Property VideoBandwidth As Double Implements ISignalAnalyzer.VideoBandwidth
    Public Property ReferenceLevel As Double Implements ISignalAnalyzer.ReferenceLevel
    ''' <summary>
    ''' Added to every level shown, in dB.
    ''' </summary>
    Public Property ReferenceLevelOffset As Double Implements ISignalAnalyzer.ReferenceLevelOffset
    ''' <summary>
    ''' Input attenuation in dB; it raises the noise shown by as much.
    ''' </summary>
    Public Property RfAttenuation As Double Implements ISignalAnalyzer.RfAttenuation
    ''' <summary>
    ''' In seconds; the time axis of a zero span trace.
    ''' </summary>
    Public Property SweepTime As Double Implements ISignalAnalyzer.SweepTime
    Public Property SweepContinuous As Boolean Implements ISignalAnalyzer.SweepContinuous
    Public Property TriggerType As SaTriggerType Implements ISignalAnalyzer.TriggerType
    Public Property TriggerHoldOff As Double Implements ISignalAnalyzer.TriggerHoldOff

    Public Sub New()
        Reset()
    End Sub

    Protected Overrides ReadOnly Property Kind As String
        Get
            Return "Signal Analyzer"
        End Get
    End Property

    Public Overrides Function Initialize() As Boolean Implements ISignalAnalyzer.Initialize
        Return MyBase.Initialize()
    End Function

    ''' <summary>
    ''' The preset: the Bluetooth band (2441 MHz, span 100 MHz), RBW 1 MHz, VBW 3 MHz, reference
    ''' level 0 dBm without offset, 10 dB attenuation, 10 ms continuous free-running sweeps,
    ''' trace 1 clear/write with the auto peak detector, no trace, no markers.
    ''' </summary>
    Public Overrides Function Reset() As Boolean Implements ISignalAnalyzer.Reset
        CenterFrequency = 2441
        FrequencySpan = 100
        ResolutionBandwidth = 1
        VideoBandwidth = 3
        ReferenceLevel = 0
        ReferenceLevelOffset = 0
        RfAttenuation = 10
        SweepTime = 0.01
        SweepContinuous = True
        TriggerType = SaTriggerType.ttFREE_RUN
        TriggerHoldOff = 0
        mTraceMode = TraceMode.tmCLEARWRITE
        mDetector = SpectrumAnalyzerDetector.AUTO_PEAK
        mTrace = Nothing
        mMarkers.Clear()
        Return True
    End Function

    Public Overrides Function Close() As Boolean Implements ISignalAnalyzer.Close
        Return MyBase.Close()
    End Function

    Public Overrides Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String) Implements ISignalAnalyzer.Configuration
        MyBase.Configuration(RFPortType, IOType, InstrumentConfiguration)
    End Sub

    Public Overrides ReadOnly Property Simulated As Boolean Implements ISignalAnalyzer.Simulated
        Get
            Return MyBase.Simulated
        End Get
    End Property

    ''' <summary>
    ''' Reference is "INT" or "EXT"; the simulated frequencies are exact with either.
    ''' </summary>
    Public Function RefFrequency(ByVal Reference As String) As Boolean Implements ISignalAnalyzer.RefFrequency
        Return True
    End Function

    ''' <summary>
    ''' Only trace 1 is simulated. A new mode starts the trace afresh.
    ''' </summary>
    Public Property TraceType(ByVal TraceNumber As Integer) As TraceMode Implements ISignalAnalyzer.TraceType
        Get
            If TraceNumber <> 1 Then Throw New NotSupportedException()
            Return mTraceMode
        End Get
        Set(ByVal value As TraceMode)
            If TraceNumber <> 1 Then Throw New NotSupportedException()
            mTraceMode = value
            mTrace = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Only trace 1 is simulated. The simulated signals are steady, so every detector shows the same.
    ''' </summary>
    Public Property TraceDetector(ByVal TraceNumber As Integer) As SpectrumAnalyzerDetector Implements ISignalAnalyzer.TraceDetector
        Get
            If TraceNumber <> 1 Then Throw New NotSupportedException()
            Return mDetector
        End Get
        Set(ByVal value As SpectrumAnalyzerDetector)
            If TraceNumber <> 1 Then Throw New NotSupportedException()
            mDetector = value
        End Set
    End Property

    ''' <summary>
    ''' The simulated signals do not change between sweeps, so one sweep leaves what SweepCount
    ''' sweeps leave. With max hold each point keeps its highest level.
    ''' </summary>
    Public Sub Sweep(ByVal SweepCount As Integer) Implements ISignalAnalyzer.Sweep
        Dim trace(POINTS - 1) As Double
        Dim noise As Double = DbmToMw(NoiseFloor(ResolutionBandwidth) + RfAttenuation)
        For i As Integer = 0 To POINTS - 1
            Dim x As Double = i / (POINTS - 1)
            Dim signal As Double
            If FrequencySpan = 0 Then
                ' In zero span the burst always fills the same stretch of the sweep, from
                ' BURST_START to BURST_START + BURST_DUTY, whatever TriggerType and TriggerHoldOff
                ' say. On a real analyzer a video or external trigger and its hold-off decide
                ' where the burst falls in time.
                signal = ReceivedPower_mW(CenterFrequency, ResolutionBandwidth, If(x >= BURST_START AndAlso x < BURST_START + BURST_DUTY, 1.0, 0.0))
            Else
                signal = ReceivedPower_mW(CenterFrequency + (x - 0.5) * FrequencySpan, ResolutionBandwidth, 1.0)
            End If
            trace(i) = MwToDbm(signal + noise) + ReferenceLevelOffset
            If mTraceMode = TraceMode.tmMAXHOLD AndAlso mTrace IsNot Nothing Then trace(i) = Math.Max(trace(i), mTrace(i))
        Next
        mTrace = trace
    End Sub

    Public Sub MarkerToPeak(ByVal MarkerNumber As Integer) Implements ISignalAnalyzer.MarkerToPeak
        mMarkers(MarkerNumber) = Array.IndexOf(mTrace, mTrace.Max())
    End Sub

    Public Function MarkerAmplitude(ByVal MarkerNumber As Integer) As Double Implements ISignalAnalyzer.MarkerAmplitude
        Return mTrace(mMarkers(MarkerNumber))
    End Function

    ''' <summary>
    ''' Trace 1 with each point's time from the start of the sweep, in seconds.
    ''' </summary>
    Public Function ReadTimeTrace(ByRef TracePoints() As PowerTimePair) As Boolean Implements ISignalAnalyzer.ReadTimeTrace
        If mTrace Is Nothing Then Return False
        ReDim TracePoints(POINTS - 1)
        For i As Integer = 0 To POINTS - 1
            TracePoints(i).TimeStamp = SweepTime * i / (POINTS - 1)
            TracePoints(i).PowerLevel = mTrace(i)
        Next
        Return True
    End Function

    Public ReadOnly Property OptimalMixelPowerLevel As Double Implements ISignalAnalyzer.OptimalMixelPowerLevel
        Get
            Return -10
        End Get
    End Property

    ''' <summary>
    ''' The attenuator's nearest setting at or above Atten: 0 to 70 dB in steps of 5 dB.
    ''' </summary>
    Public Function CheckRFAttValue(ByVal Atten As Double) As Double Implements ISignalAnalyzer.CheckRFAttValue
        Return Math.Min(MAX_ATTENUATION, Math.Max(0, Math.Ceiling(Atten / 5) * 5))
    End Function

    ''' <summary>
    ''' The highest attenuator setting at which a signal of dMin_MeasurementPower (dBm) stays 10 dB
    ''' above the noise shown with RBW dRBW_MHz.
    ''' </summary>
    Public Function MaximumRFAttenuation(ByVal dRBW_MHz As Double, ByVal dMin_MeasurementPower As Double) As Integer Implements ISignalAnalyzer.MaximumRFAttenuation
        Return CInt(Math.Min(MAX_ATTENUATION, Math.Max(0, Math.Floor((dMin_MeasurementPower - 10 - NoiseFloor(dRBW_MHz)) / 5) * 5)))
    End Function

    ''' <summary>
    ''' Noise shown with no attenuation and RBW rbwMHz, in dBm.
    ''' </summary>
    Private Shared Function NoiseFloor(ByVal rbwMHz As Double) As Double
        Return NOISE_DENSITY_DBM_HZ + 10 * Math.Log10(rbwMHz * 1000000.0)
    End Function

    Private Function NotSupported_Boolean() As Boolean Implements ISignalAnalyzer.Configure
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_AutomaticRefLevel(ByRef ErrorString As String) As Boolean Implements ISignalAnalyzer.AutomaticRefLevel
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Integer() As Integer Implements ISignalAnalyzer.GetMaxTraceSamples
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_GetIQData(ByRef IData() As Single, ByRef QData() As Single, ByRef frequency As String, ByRef modulation As String, ByVal iPowerClass As Integer, ByRef ErrorString As String) As Boolean Implements ISignalAnalyzer.GetIQData
        Throw New NotSupportedException()
    End Function

    Private Sub NotSupported_String(ByVal text As String) Implements ISignalAnalyzer.DisplayUpdate
        Throw New NotSupportedException()
    End Sub

    Private Function NotSupported_StringBoolean(ByVal text As String) As Boolean Implements ISignalAnalyzer.IOTimeout
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_RefFrequency(ByVal Reference As String, ByVal Frequency As Integer) As Boolean Implements ISignalAnalyzer.RefFrequency
        Throw New NotSupportedException()
    End Function

    Private Sub NotSupported_MarkerToFrequency(ByVal MarkerNumber As Integer, ByVal Frequency As Double) Implements ISignalAnalyzer.MarkerToFrequency
        Throw New NotSupportedException()
    End Sub

    Private Function NotSupported_IntegerDouble(ByVal number As Integer) As Double Implements ISignalAnalyzer.MarkerFrequency
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_IntegerBoolean(ByVal number As Integer) As Boolean Implements ISignalAnalyzer.TurnOffFrequencyLine, ISignalAnalyzer.DeleteLimitLine
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SetFrequencyLine(ByVal LineNumber As Integer, ByVal FrequencyInMHz As Double) As Boolean Implements ISignalAnalyzer.SetFrequencyLine
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_ReadFrequencyTrace(ByRef TracePoints() As FrequencyAmplitudePair) As Boolean Implements ISignalAnalyzer.ReadFrequencyTrace
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_ReadFskTrace(ByRef TracePoints() As FskTimePair) As Boolean Implements ISignalAnalyzer.ReadFskTrace
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_AdjSweepTime(ByVal PacketType As String) As Double Implements ISignalAnalyzer.AdjSweepTime
        Throw New NotSupportedException()
    End Function

    Private Sub NotSupported_TestCaseDelay(ByVal t As Single) Implements ISignalAnalyzer.TestCaseDelay
        Throw New NotSupportedException()
    End Sub

    Private Sub NotSupported_Sub() Implements ISignalAnalyzer.EnableESB, ISignalAnalyzer.EnableOpcBit, ISignalAnalyzer.ClearStatusBit
        Throw New NotSupportedException()
    End Sub

    Private Function NotSupported_ShowLimitLine(ByVal LimitLineNumber As Integer, ByVal Points() As FrequencyLossPair, ByVal LimitName As String) As Boolean Implements ISignalAnalyzer.ShowLimitLine
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SelfTest() As SelfTestResult Implements ISignalAnalyzer.SelfTest
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Calibrate() As CalibrationResult Implements ISignalAnalyzer.Calibrate
        Throw New NotSupportedException()
    End Function

    Private ReadOnly Property NotSupported_ShortName As String Implements ISignalAnalyzer.ShortName
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Private ReadOnly Property NotSupported_ReadOnlyDouble As Double Implements ISignalAnalyzer.MinimumFrequency, ISignalAnalyzer.MaximumFrequency
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Private ReadOnly Property NotSupported_FrequencyLineOn(ByVal LineNumber As Integer) As Boolean Implements ISignalAnalyzer.FrequencyLineOn
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Private ReadOnly Property NotSupported_FrequencyLineValue(ByVal LineNumber As Integer) As Double Implements ISignalAnalyzer.FrequencyLineValue
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Private Property NotSupported_Double As Double Implements ISignalAnalyzer.StartFrequency, ISignalAnalyzer.StopFrequency, ISignalAnalyzer.SweepPoints, ISignalAnalyzer.InputAttenuator, ISignalAnalyzer.VideoTriggerLevel, ISignalAnalyzer.ExternalTriggerOffset, ISignalAnalyzer.SymbolRate, ISignalAnalyzer.FilterAlpha, ISignalAnalyzer.FskReferenceDeviation, ISignalAnalyzer.FrameLength, ISignalAnalyzer.ResultLength, ISignalAnalyzer.MemorySize, ISignalAnalyzer.YRange, ISignalAnalyzer.TrackingGenSourcePower
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Double)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property NotSupported_StringProperty As String Implements ISignalAnalyzer.DISP_TRAC_MODE, ISignalAnalyzer.Det_Pos
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property NotSupported_BooleanProperty As Boolean Implements ISignalAnalyzer.SweepTimeAuto, ISignalAnalyzer.NormalizeUnitCircle, ISignalAnalyzer.FindBurst, ISignalAnalyzer.TrackingGenSourceOn
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property NotSupported_HoldContOn(ByVal TraceNumber As Integer) As Boolean Implements ISignalAnalyzer.HoldContOn
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property NotSupported_TriggerDelay(ByVal PacketType As String) As Double Implements ISignalAnalyzer.TriggerDelay
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Double)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property NotSupported_TriggerDelay(ByVal PacketType As String, ByVal UnModulatedPart As Integer) As Double Implements ISignalAnalyzer.TriggerDelay
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Double)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property NotSupported_ReferenceSource As SaReferenceSource Implements ISignalAnalyzer.ReferenceSource
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As SaReferenceSource)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property NotSupported_InstrumentMode As SaAnalyzerMode Implements ISignalAnalyzer.InstrumentMode
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As SaAnalyzerMode)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property NotSupported_DigitalDemodulationType As SaDigitalModulation Implements ISignalAnalyzer.DigitalDemodulationType
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As SaDigitalModulation)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property NotSupported_InputFilter As SaInputFilter Implements ISignalAnalyzer.TestSignalInputFilter, ISignalAnalyzer.ReferenceSignalInputFilter
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As SaInputFilter)
            Throw New NotSupportedException()
        End Set
    End Property
End Class
