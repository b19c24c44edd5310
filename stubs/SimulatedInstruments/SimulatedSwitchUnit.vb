' Stands in for a switch unit driver (ISwitchUnit), which routes the RF paths between the device
' under test and the instruments. Every simulated route has the same loss: the number after
' "LOSS=" in the instrument's configuration text, in dB (for example "SIM LOSS=1.5"), or 0.

Public Class SimulatedSwitchUnit
    Inherits SimulatedInstrumentBase
    Implements ISwitchUnit

    Public Event ErrorOccurred(ByVal ErrorString As String) Implements ISwitchUnit.ErrorOccurred
    Public Event CommandDone(ByVal InfoString As String) Implements ISwitchUnit.CommandDone

    Protected Overrides ReadOnly Property Kind As String
        Get
            Return "Switch Unit"
        End Get
    End Property

    Public Overrides Function Initialize() As Boolean Implements ISwitchUnit.Initialize
        Return MyBase.Initialize()
    End Function

    Public Overrides Function Reset() As Boolean Implements ISwitchUnit.Reset
        Return True
    End Function

    Public Overrides Function Close() As Boolean Implements ISwitchUnit.Close
        Return MyBase.Close()
    End Function

    ''' <summary>
    ''' Sets the path loss from "LOSS=&lt;dB&gt;" in InstrumentConfiguration.
    ''' </summary>
    Public Overrides Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String) Implements ISwitchUnit.Configuration
        MyBase.Configuration(RFPortType, IOType, InstrumentConfiguration)
        Dim loss As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(If(InstrumentConfiguration, ""), "LOSS\s*=\s*([-+]?[0-9]*\.?[0-9]+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        PathLoss_dB = If(loss.Success, Double.Parse(loss.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), 0)
    End Sub

    Public Overrides ReadOnly Property Simulated As Boolean Implements ISwitchUnit.Simulated
        Get
            Return MyBase.Simulated
        End Get
    End Property

    ''' <summary>
    ''' The routes: each has the configured loss.
    ''' </summary>
    Private Function Activate() As Boolean Implements ISwitchUnit.Activate_direct_pass, ISwitchUnit.Activate_low_frequencies_Interferer, ISwitchUnit.Activate_low_frequencies_Interferer_with_low_pass_filter, ISwitchUnit.Activate_high_frequencies_Interferer, ISwitchUnit.Activate_both_Interferers
        Return True
    End Function

    Private Function NotSupported_Boolean() As Boolean Implements ISwitchUnit.Configure
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SetRelays(ByVal RelayNumber As Integer, ByVal Position As Integer) As Boolean Implements ISwitchUnit.SetRelays
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SelfTest() As SelfTestResult Implements ISwitchUnit.SelfTest
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Calibrate() As CalibrationResult Implements ISwitchUnit.Calibrate
        Throw New NotSupportedException()
    End Function

    Private ReadOnly Property NotSupported_ShortName As String Implements ISwitchUnit.ShortName
        Get
            Throw New NotSupportedException()
        End Get
    End Property
End Class
