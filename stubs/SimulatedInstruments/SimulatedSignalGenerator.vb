' Stands in for a signal generator driver (ISignalGenerator), used as the low and as the high
' frequency generator. It sends a carrier at Frequency (MHz) and Amplitude (dBm) while RfOn; the
' analyzer and the power meter receive it (see SimulatedRF).

Public Class SimulatedSignalGenerator
    Inherits SimulatedInstrumentBase
    Implements ISignalGenerator

    Public Event ErrorOccurred(ByVal ErrorString As String) Implements ISignalGenerator.ErrorOccurred
    Public Event CommandDone(ByVal InfoString As String) Implements ISignalGenerator.CommandDone

    Private ReadOnly mSource As New RFSource

    Protected Overrides ReadOnly Property Kind As String
        Get
            Return "Signal Generator"
        End Get
    End Property

    Public Overrides Function Initialize() As Boolean Implements ISignalGenerator.Initialize
        If Not Sources.Contains(mSource) Then Sources.Add(mSource)
        Return MyBase.Initialize()
    End Function

    ''' <summary>
    ''' Switches the output off.
    ''' </summary>
    Public Overrides Function Reset() As Boolean Implements ISignalGenerator.Reset
        mSource.IsOn = False
        Return True
    End Function

    Public Overrides Function Close() As Boolean Implements ISignalGenerator.Close
        Sources.Remove(mSource)
        Return MyBase.Close()
    End Function

    Public Overrides Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String) Implements ISignalGenerator.Configuration
        MyBase.Configuration(RFPortType, IOType, InstrumentConfiguration)
    End Sub

    Public Overrides ReadOnly Property Simulated As Boolean Implements ISignalGenerator.Simulated
        Get
            Return MyBase.Simulated
        End Get
    End Property

    ''' <summary>
    ''' Reference is "INT" or "EXT"; a simulated generator's frequency is exact with either.
    ''' </summary>
    Public Function RefFrequency(ByVal Reference As String) As Boolean Implements ISignalGenerator.RefFrequency
        Return True
    End Function

    Public Property RfOn As Boolean Implements ISignalGenerator.RfOn
        Get
            Return mSource.IsOn
        End Get
        Set(ByVal value As Boolean)
            mSource.IsOn = value
        End Set
    End Property

    ''' <summary>
    ''' In MHz.
    ''' </summary>
    Public Property Frequency As Double Implements ISignalGenerator.Frequency
        Get
            Return mSource.FrequencyMHz
        End Get
        Set(ByVal value As Double)
            mSource.FrequencyMHz = value
        End Set
    End Property

    ''' <summary>
    ''' In dBm.
    ''' </summary>
    Public Property Amplitude As Double Implements ISignalGenerator.Amplitude
        Get
            Return mSource.LevelDbm
        End Get
        Set(ByVal value As Double)
            mSource.LevelDbm = value
        End Set
    End Property

    ''' <summary>
    ''' Digital (Bluetooth EDR) modulation on or off. The simulated carrier keeps its power either way.
    ''' </summary>
    Public Function DMSwitchOn(ByVal status As Boolean) As Boolean Implements ISignalGenerator.DMSwitchOn
        Return True
    End Function

    Private Function NotSupported_Boolean() As Boolean Implements ISignalGenerator.Configure, ISignalGenerator.DMSetStandartParameter
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_StringBoolean(ByVal text As String) As Boolean Implements ISignalGenerator.DMPayloadPattern, ISignalGenerator.DMSetStandartParameter, ISignalGenerator.WriteToInstrument
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_BooleanBoolean(ByVal state As Boolean) As Boolean Implements ISignalGenerator.DMControlState
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_IntegerBoolean(ByVal value As Integer) As Boolean Implements ISignalGenerator.DMSetSymbolrate
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_setEDR(ByVal LEncoded As bt_edr_base.LECoded) As Boolean Implements ISignalGenerator.setEDR
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_DMModulation(ByVal modulation As ISignalGenerator.ModulationInterference) As Boolean Implements ISignalGenerator.DMModulation
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_RefFrequency(ByVal Reference As String, ByVal Frequency As Integer) As Boolean Implements ISignalGenerator.RefFrequency
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SelfTest() As SelfTestResult Implements ISignalGenerator.SelfTest
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Calibrate() As CalibrationResult Implements ISignalGenerator.Calibrate
        Throw New NotSupportedException()
    End Function

    Private ReadOnly Property NotSupported_ShortName As String Implements ISignalGenerator.ShortName
        Get
            Throw New NotSupportedException()
        End Get
    End Property
End Class
