' Stands in for a power meter driver (IPowerMeter). Its sensor takes in the whole band: it reads
' the power of every source that is on, less the path loss, above a floor of -70 dBm (see
' SimulatedRF).

Public Class SimulatedPowerMeter
    Inherits SimulatedInstrumentBase
    Implements IPowerMeter

    Public Event ErrorOccurred(ByVal ErrorString As String) Implements IPowerMeter.ErrorOccurred
    Public Event CommandDone(ByVal InfoString As String) Implements IPowerMeter.CommandDone

    ''' <summary>
    ''' What the sensor reads with nothing at its input, in dBm.
    ''' </summary>
    Private Const NOISE_FLOOR_DBM As Double = -70

    Protected Overrides ReadOnly Property Kind As String
        Get
            Return "Power Meter"
        End Get
    End Property

    Public Overrides Function Initialize() As Boolean Implements IPowerMeter.Initialize
        Return MyBase.Initialize()
    End Function

    Public Overrides Function Reset() As Boolean Implements IPowerMeter.Reset
        Return True
    End Function

    Public Overrides Function Close() As Boolean Implements IPowerMeter.Close
        Return MyBase.Close()
    End Function

    Public Overrides Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String) Implements IPowerMeter.Configuration
        MyBase.Configuration(RFPortType, IOType, InstrumentConfiguration)
    End Sub

    Public Overrides ReadOnly Property Simulated As Boolean Implements IPowerMeter.Simulated
        Get
            Return MyBase.Simulated
        End Get
    End Property

    ''' <summary>
    ''' In dBm; bursts count with the part of the time they are on.
    ''' </summary>
    Public Function AveragePower() As Double Implements IPowerMeter.AveragePower
        Return MwToDbm(ReceivedPower_mW(0, Double.PositiveInfinity, BURST_DUTY) + DbmToMw(NOISE_FLOOR_DBM))
    End Function

    Private Function NotSupported_Boolean() As Boolean Implements IPowerMeter.Configure, IPowerMeter.Zero
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Double() As Double Implements IPowerMeter.VSWR
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Frequency(ByVal targetFreq_Hz As Double) As Boolean Implements IPowerMeter.Frequency
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SelfTest() As SelfTestResult Implements IPowerMeter.SelfTest
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Calibrate() As CalibrationResult Implements IPowerMeter.Calibrate
        Throw New NotSupportedException()
    End Function

    Private ReadOnly Property NotSupported_ShortName As String Implements IPowerMeter.ShortName
        Get
            Throw New NotSupportedException()
        End Get
    End Property
End Class
