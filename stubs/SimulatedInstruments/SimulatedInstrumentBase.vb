' Stands in for the part that every instrument driver shares (IInstrumentBase): the instrument's
' name, address and session. A simulated instrument has no session to open; members that the
' project does not call throw NotSupportedException.

Public MustInherit Class SimulatedInstrumentBase
    Implements IInstrumentBase

    Protected mInitialized As Boolean
    ''' <summary>
    ''' The address (or other text) that the instrument configuration gives.
    ''' </summary>
    Protected mConfiguration As String = ""

    ''' <summary>
    ''' What the instrument is, for DeviceName.
    ''' </summary>
    Protected MustOverride ReadOnly Property Kind As String

    Public Overridable Function Initialize() As Boolean Implements IInstrumentBase.Initialize
        mInitialized = True
        Return True
    End Function

    Public MustOverride Function Reset() As Boolean Implements IInstrumentBase.Reset

    ''' <summary>
    ''' False if the instrument was not initialized.
    ''' </summary>
    Public Overridable Function Close() As Boolean Implements IInstrumentBase.Close
        If Not mInitialized Then Return False
        mInitialized = False
        Return True
    End Function

    Public Overridable Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String) Implements IInstrumentBase.Configuration
        mConfiguration = InstrumentConfiguration
    End Sub

    Public ReadOnly Property DeviceName As String Implements IInstrumentBase.DeviceName
        Get
            Return "Simulated " & Kind & " (" & mConfiguration & ")"
        End Get
    End Property

    Public Overridable ReadOnly Property Simulated As Boolean Implements IInstrumentBase.Simulated
        Get
            Return True
        End Get
    End Property

    Private Function NotSupported_Boolean() As Boolean Implements IInstrumentBase.Configure
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_StringBoolean(ByVal text As String) As Boolean Implements IInstrumentBase.IOTimeout, IInstrumentBase.WriteToInstrument
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Read(ByRef ReadString As String) As Boolean Implements IInstrumentBase.ReadFromInstrument
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SerialPoll(ByVal SerialPollTimeout As Integer) As String Implements IInstrumentBase.SerialPollFromInstrument
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SelfTest() As SelfTestResult Implements IInstrumentBase.SelfTest
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Calibrate() As CalibrationResult Implements IInstrumentBase.Calibrate
        Throw New NotSupportedException()
    End Function

    Private ReadOnly Property NotSupported_String As String Implements IInstrumentBase.ShortName, IInstrumentBase.Version, IInstrumentBase.Description, IInstrumentBase.DefaultConfigurationString, IInstrumentBase.ShortDescription
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Private ReadOnly Property NotSupported_SupportedIO As InstrumentIOConfigurationTypes Implements IInstrumentBase.SupportedIO
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Private ReadOnly Property NotSupported_SupportedRFPorts(ByVal instrumentType As String) As InstrumentRFPortConfigurationTypes Implements IInstrumentBase.SupportedRFPorts
        Get
            Throw New NotSupportedException()
        End Get
    End Property
End Class
