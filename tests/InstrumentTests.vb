Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports SimulatedInstruments

''' <summary>
''' Loading drivers from an instrument configuration (TestCaseBase) and the driver base classes
''' over the GPIB (NI4882) and VISA (rscmw) stand-ins.
''' </summary>
<Collection("Instruments")>
Public Class InstrumentTests
    Implements IDisposable

    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "instr-" & Guid.NewGuid().ToString("N"))
    Private sa As ISignalAnalyzer, sg As ISignalGenerator, bt As IBluetoothTester, su As ISwitchUnit, pm As IPowerMeter, sgh As ISignalGenerator, ps As IPowerSupply

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        gsStartPath = mFolder
        gsTestInstrumentPath = TestFolder
        gbSkipCBTReset = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mFolder, True)
    End Sub

    <Fact>
    Public Sub TheExampleConfigurationLoadsEveryInstrument()
        Dim config = DirectCast(LoadConfigurationFromXml(TestFolder & "../../../../002_welretoute/example/data/Simulation.xml", GetType(cInstrumentConfiguration)), cInstrumentConfiguration)
        Dim tc As New LoaderCase(True, config)
        Assert.True(tc.LoadTestInstruments(config, "", sa, sg, bt, su, pm, sgh))
        Assert.True(tc.LoadPowerSupply(config, "", ps))
        For Each name In {"Bluetooth Tester", "Signal Analyzer", "Signal Generator", "Switch Unit", "Power Meter", "Power Supply"}
            Assert.Contains("Initialization of " & name & " (Simulated ", tc.UI.Report.ToString())
        Next
        Assert.NotSame(sg, sgh)
        Assert.True(tc.CloseInstruments("", sa, sg, Nothing, bt, su, sgh, pm))
    End Sub

    <Fact>
    Public Sub AGpibDriverLoadsAndTalksThroughTheGpibLibraryAndLogsItsCommands()
        Dim config = BenchConfiguration(BenchEntry("BT", SimDll, "127.0.0.1"), BenchEntry("PS", TestDll, "GPIB0::7::INSTR"))
        Dim tc As New LoaderCase(False, config)
        Assert.True(tc.LoadPowerSupply(config, "", ps))
        Assert.Contains("Initialization of Power Supply (GPIB power supply at 7): OK.", tc.UI.Report.ToString())
        Dim driver = DirectCast(ps, GpibPowerSupply), answer As String = ""
        Directory.CreateDirectory(Path.Combine(mFolder, "gpiblog"))
        cGpibBaseClass.SaveGPIBLog = True
        Try
            Assert.True(driver.WriteToInstrument("*IDN?"))
        Finally
            cGpibBaseClass.SaveGPIBLog = False
        End Try
        Assert.Contains("*IDN?", File.ReadAllText(Path.Combine(mFolder, "gpiblog", driver.DeviceName & ".txt")))
        Assert.True(driver.ReadFromInstrument(answer))
        Assert.Equal("Simulated,GPIB0::7::96,0,1.0" & vbLf, answer)
        Assert.Equal("0", driver.SerialPollFromInstrument(1))
        Assert.True(driver.Reset())
        driver.GoToLocal()
        Assert.True(driver.Close())
        Assert.False(driver.WriteToInstrument("*RST"))
        Assert.Equal("Interface not initialized.", driver.LastError)
    End Sub

    <Fact>
    Public Sub ASimulationOnlyTestCaseRefusesARealDriverBeforeItIsInitialized()
        Dim config = BenchConfiguration(BenchEntry("BT", SimDll, "127.0.0.1"), BenchEntry("PS", TestDll, "GPIB0::7::INSTR"))
        Dim tc As New LoaderCase(True, config), message As String = ""
        Assert.False(tc.LoadPowerSupply(config, message, ps))
        Assert.Contains("ERROR: Initialization of Power Supply: Failed", message)
        Assert.Contains("Your license only supports simulated test equipments.", tc.UI.Report.ToString())
        Assert.False(CType(ps, IInstrumentBase).WriteToInstrument("*RST"))
    End Sub

    <Fact>
    Public Sub AMissingDriverIsReportedAndTheOperatorChoosesToGoOn()
        Dim config = BenchConfiguration(BenchEntry("SA", "Missing.dll", "GPIB0::20::INSTR"), BenchEntry("PM", SimDll, "GPIB0::13::INSTR"))
        Dim tc As New LoaderCase(True, config)
        Using answers As New DialogAnswers(DialogResult.OK)
            Assert.True(tc.LoadTestInstruments(config, "", sa, sg, bt, su, pm, sgh))
            Assert.Equal({"MessageBoxForm: " & gsPopupTitle}, answers.Answered)
        End Using
        Assert.Contains("SA: ERROR: Initialization of signal analyzer: failed", tc.UI.Report.ToString())
        Assert.Null(sa)
        Assert.Contains("Initialization of Power Meter (Simulated Power Meter (GPIB0::13::INSTR)): OK.", tc.UI.Report.ToString())
    End Sub

    <Fact>
    Public Sub ASecondLoadReusesAConnectedBluetoothTesterOnlyWhenItsResetIsSkipped()
        Dim config = BenchConfiguration(BenchEntry("BT", TestDll, "127.0.0.1"), BenchEntry("PS", SimDll, "GPIB0::5::INSTR"))
        Dim first As IBluetoothTester = Nothing
        Assert.True(New LoaderCase(True, config).LoadTestInstruments(config, "", sa, sg, first, su, pm, sgh))
        gbSkipCBTReset = True
        Dim tc As New LoaderCase(True, config)
        Assert.True(tc.LoadTestInstruments(config, "", sa, sg, bt, su, pm, sgh))
        Assert.Same(first, bt)
        Assert.Contains("Initialization of Bluetooth Tester (Simulated Bluetooth Tester (127.0.0.1)): Skipped.", tc.UI.Report.ToString())
        gbSkipCBTReset = False
        Assert.True(New LoaderCase(True, config).LoadTestInstruments(config, "", sa, sg, bt, su, pm, sgh))
        Assert.NotSame(first, bt)
    End Sub

    <Fact>
    Public Sub AGpibReadWithNothingToReadGivesUpAfterTheNamedTimeout()
        Dim driver As New GpibPowerSupply(), answer As String = ""
        driver.Configuration(InstrumentRFPortConfigurationTypes.None, InstrumentIOConfigurationTypes.GPIB, "GPIB0::7::INSTR")
        Assert.True(driver.Initialize())
        Assert.True(driver.IOTimeout("T300ms"))
        Dim watch = Stopwatch.StartNew()
        Assert.False(driver.ReadFromInstrument(answer))
        Assert.InRange(watch.ElapsedMilliseconds, 250L, 3000L)
        Assert.Contains("T300ms", driver.LastError)
    End Sub

    <Fact>
    Public Sub ASerialPollOfAClosedInstrumentGivesUpAfterItsTimeout()
        Dim driver As New GpibPowerSupply()
        driver.Configuration(InstrumentRFPortConfigurationTypes.None, InstrumentIOConfigurationTypes.GPIB, "GPIB0::7::INSTR")
        Assert.True(driver.Initialize() AndAlso driver.Close())
        Dim watch = Stopwatch.StartNew()
        Assert.Equal("", driver.SerialPollFromInstrument(1))
        Assert.InRange(watch.ElapsedMilliseconds, 900L, 5000L)
        Assert.Equal("Interface not initialized.", driver.LastError)
    End Sub

    <Fact>
    Public Sub AVisaDriverInitializesWritesReadsAndQueriesThroughTheVisaLibrary()
        Dim driver As New TcpipDriver("127.0.0.1")
        Assert.True(driver.Initialize())
        Assert.Equal("Simulated,TCPIP0::127.0.0.1::inst0::INSTR,0,1.0", driver.Query("*IDN?"))
        Assert.True(driver.Write("*RST;*OPC?"))
        Assert.Equal("1", driver.Read())
        Assert.Equal("0", driver.QueryDirect("SYST:ERR?"))
        Assert.Equal("T3s", driver.Timeout("T3s"))
        Assert.Equal(0, driver.Poll())
        Assert.True(driver.Reset() AndAlso driver.Close())
        Assert.Contains("VISA instrument at 127.0.0.1 - Write - 2: *IDN?", File.ReadAllText(Path.Combine(mFolder, "LorroTro.BluetoothRFTestSolution.GPIB.Log.txt")))
    End Sub
End Class

''' <summary>
''' Instrument configurations of the simulated drivers and of the drivers in this assembly.
''' </summary>
Friend Module TestBench
    Friend Const SimDll As String = "SimulatedInstruments.dll"
    Friend ReadOnly TestDll As String = Path.GetFileName(GetType(GpibPowerSupply).Assembly.Location)
    Friend ReadOnly TestFolder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar

    ''' <summary>
    ''' An address starting with "GPIB" makes a GPIB entry, any other a TCP/IP entry.
    ''' </summary>
    Friend Function BenchEntry(ByVal name As String, ByVal dll As String, ByVal address As String) As Instrument
        Return New Instrument With {.InstrumentName = name, .InstrumentDllFile = dll, .InstrumentGPIBConfiguration = address, .InstrumentTCPIPConfiguration = address,
            .InstrumentIOConfiguration = If(address.StartsWith("GPIB"), InstrumentIOConfigurationTypes.GPIB, InstrumentIOConfigurationTypes.TCPIP)}
    End Function

    Friend Function BenchConfiguration(ByVal ParamArray entries As Instrument()) As cInstrumentConfiguration
        Return New cInstrumentConfiguration With {.Instruments = entries, .InstrumentCount = entries.Length, .InstrumentConfigurationFileName = "Bench.xml"}
    End Function
End Module

''' <summary>
''' Answers, in order, the modal windows (dialogs, message boxes) that the code shows on this
''' thread, then OK; each answered window is listed as "type: title".
''' </summary>
Friend Class DialogAnswers
    Implements IDisposable
    Public ReadOnly Answered As New List(Of String)
    Private ReadOnly mAnswers As Queue(Of DialogResult)
    Private ReadOnly mTimer As New Windows.Forms.Timer With {.Interval = 100}
    Private mLast As Form

    Public Sub New(ByVal ParamArray answers As DialogResult())
        mAnswers = New Queue(Of DialogResult)(answers)
        AddHandler mTimer.Tick, AddressOf Answer
        mTimer.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        Dim form As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
        If form Is Nothing OrElse form Is mLast Then Return
        mLast = form
        Answered.Add(form.GetType().Name & ": " & form.Text)
        form.DialogResult = If(mAnswers.Count > 0, mAnswers.Dequeue(), DialogResult.OK)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class

''' <summary>
''' A test case as the host runs it, made for the simulation-only key or not, with a report.
''' </summary>
Friend Class LoaderCase
    Inherits TestCaseBase
    Public ReadOnly UI As New ReportUI

    Public Sub New(ByVal simulationOnly As Boolean, ByVal configuration As cInstrumentConfiguration)
        If simulationOnly Then mi_USB_KEY_TYPE = bt_edr_base.USB_KEY_BT_SIM
        UserInterface = UI
        InstrumentConfiguration = configuration
    End Sub

    Protected Overrides Function DoTestStep(ByVal TestStepIndex As Integer) As Boolean
        Return True
    End Function

    Protected Overrides Sub SetSkiperFlags()
    End Sub

    Public Overrides ReadOnly Property TestGroup As eTestGroupType
        Get
            Return eTestGroupType.UN_SKIPABLE
        End Get
    End Property

    Public Overrides Function GetCustomParameterLabel(ByVal Index As Integer) As String
        Return ""
    End Function

    Public Overrides Function GetCustomParameterStrings(ByVal Index As Integer) As String()
        Return {}
    End Function

    Public Overrides Function GetCustomParameterValue(ByVal Index As Integer, ByVal Value As Integer) As String
        Return ""
    End Function
End Class

''' <summary>
''' The host's log window: keeps the report; the detail log and the rest are not needed here.
''' </summary>
Friend Class ReportUI
    Implements IUserInterface
    Public ReadOnly Report As New System.Text.StringBuilder
    Public Property Enable As Boolean Implements IUserInterface.Enable

    Public Function AddTextToLog(ByVal text As String) As Boolean Implements IUserInterface.AddTextToLog
        Report.AppendLine(text)
        Return True
    End Function

    Private Function AddTextToLog(ByVal text As String, ByVal skipReturn As Boolean) As Boolean Implements IUserInterface.AddTextToLog
        Return AddTextToLog(text)
    End Function

    Private Function Done() As Boolean Implements IUserInterface.PasteClipBoard, IUserInterface.StartNewLog, IUserInterface.OpenLog, IUserInterface.CloseMessagetoUser, IUserInterface.ClearDetailedLog, IUserInterface.PauseTestMethod, IUserInterface.ResumeTestMethod, IUserInterface.StopTestMethod, IUserInterface.TestRunning, IUserInterface.ShowReport
        Return True
    End Function

    Private Function Done(ByVal text As String) As Boolean Implements IUserInterface.AddToDetailedLog
        Return True
    End Function

    Private Function Done(ByVal flag As Boolean) As Boolean Implements IUserInterface.SaveLog, IUserInterface.ClearLog
        Return True
    End Function

    Private Function Done(ByVal text As String, ByVal wait As Boolean, ByVal cancel As Boolean) As Boolean Implements IUserInterface.ShowMessageToUser
        Return True
    End Function

    Private Function Done(ByVal question As String, ByRef yes As Boolean) As Boolean Implements IUserInterface.QuestionToUser
        Return True
    End Function

    Private Function Done(ByVal f As Font, ByVal allText As Boolean) As Boolean Implements IUserInterface.ChangeFont
        Return True
    End Function

    Private Function Done(ByVal color As Color) As Boolean Implements IUserInterface.ChangeForeColor
        Return True
    End Function

    Private Function Done(ByVal definition As cTestDefinition, ByVal prompt As Boolean) As Boolean Implements IUserInterface.StartTestMethod
        Return True
    End Function

    Private Function CurrentFont() As Font Implements IUserInterface.GetCurrentFont
        Return Nothing
    End Function
End Class

''' <summary>
''' A power supply driver on GPIB built on cGpibBaseClass, a real (not simulated) driver: the
''' primary address comes from the configuration text ("GPIB0::7::INSTR").
''' </summary>
Public Class GpibPowerSupply
    Inherits cGpibBaseClass
    Implements IPowerSupply, IInstrumentBase

    Public Event ErrorOccurred(ByVal ErrorString As String) Implements IPowerSupply.ErrorOccurred
    Public Event CommandDone(ByVal InfoString As String) Implements IPowerSupply.CommandDone
    Public LastError As String = ""
    Private Property Setting As Double Implements IPowerSupply.Voltage, IPowerSupply.Current

    Public Overrides ReadOnly Property DeviceName As String Implements IInstrumentBase.DeviceName
        Get
            Return "GPIB power supply at " & myGpibAddress
        End Get
    End Property

    Public Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String) Implements IInstrumentBase.Configuration
        myGpibAddress = CInt(InstrumentConfiguration.Split(":"c)(2))
    End Sub

    Public Function Initialize() As Boolean Implements IInstrumentBase.Initialize
        Return Base_Initialize(LastError)
    End Function

    Public Function Reset() As Boolean Implements IInstrumentBase.Reset
        Return Base_Reset(LastError)
    End Function

    Public Function Close() As Boolean Implements IInstrumentBase.Close
        Return Base_Close(LastError)
    End Function

    Public Function IOTimeout(ByVal timeout As String) As Boolean Implements IInstrumentBase.IOTimeout
        Return Base_IOTimeout(timeout, LastError)
    End Function

    Public Function WriteToInstrument(ByVal command As String) As Boolean Implements IInstrumentBase.WriteToInstrument
        Return Base_WriteToInstrument(command, LastError)
    End Function

    Public Function ReadFromInstrument(ByRef answer As String) As Boolean Implements IInstrumentBase.ReadFromInstrument
        Return Base_ReadFromInstrument(answer, LastError)
    End Function

    Public Function SerialPollFromInstrument(ByVal timeoutSeconds As Integer) As String Implements IInstrumentBase.SerialPollFromInstrument
        Dim status As Byte
        Return If(Base_SerialPollFromInstrument(status, LastError, timeoutSeconds), status.ToString(), "")
    End Function

    Public Sub GoToLocal()
        Base_GoToLocal()
    End Sub

    Public ReadOnly Property Simulated As Boolean Implements IInstrumentBase.Simulated
        Get
            Return False
        End Get
    End Property

    Private Function NotSupported() As Boolean Implements IPowerSupply.PowerOn, IPowerSupply.PowerOff, IInstrumentBase.Configure
        Throw New NotSupportedException()
    End Function

    Private ReadOnly Property Limit As Double Implements IPowerSupply.MaxVoltage, IPowerSupply.MaxCurrent

    Private Function SelfTest() As SelfTestResult Implements IInstrumentBase.SelfTest
        Return Base_SelfTest(LastError)
    End Function

    Private Function Calibrate() As CalibrationResult Implements IInstrumentBase.Calibrate
        Return Base_Calibrate(LastError)
    End Function

    Private ReadOnly Property Texts As String Implements IInstrumentBase.ShortName, IInstrumentBase.Version, IInstrumentBase.Description, IInstrumentBase.DefaultConfigurationString, IInstrumentBase.ShortDescription

    Private ReadOnly Property IO As InstrumentIOConfigurationTypes = InstrumentIOConfigurationTypes.GPIB Implements IInstrumentBase.SupportedIO

    Private ReadOnly Property Ports(ByVal instrumentType As String) As InstrumentRFPortConfigurationTypes Implements IInstrumentBase.SupportedRFPorts
        Get
            Return InstrumentRFPortConfigurationTypes.None
        End Get
    End Property
End Class

''' <summary>
''' A driver on the VISA (TCP/IP) interface built on cHWIOBaseClass.
''' </summary>
Public Class TcpipDriver
    Inherits cHWIOBaseClass
    Public LastError As String = ""

    Public Sub New(ByVal address As String)
        myIOConfig = InstrumentIOConfigurationTypes.TCPIP
        SetTcpipAddress(address)
    End Sub

    Public Overrides ReadOnly Property SupportedIO As InstrumentIOConfigurationTypes
        Get
            Return InstrumentIOConfigurationTypes.TCPIP
        End Get
    End Property

    Public Overrides ReadOnly Property DeviceName As String
        Get
            Return "VISA instrument at " & myTCPIPAddress
        End Get
    End Property

    Public Function Initialize() As Boolean
        Return Base_Initialize(LastError)
    End Function

    Public Function Query(ByVal command As String) As String
        Return WriteGpib(command)
    End Function

    Public Function QueryDirect(ByVal command As String) As String
        Return Base_QueryRWInstrument(command, LastError)
    End Function

    Public Function Write(ByVal command As String) As Boolean
        Return Base_WriteToInstrument(command, LastError)
    End Function

    Public Function Read() As String
        Dim answer As String = ""
        Base_ReadFromInstrument(answer, LastError)
        Return answer
    End Function

    Public Function Timeout(ByVal name As String) As String
        Base_IOTimeout(name, LastError)
        Return Base_IOTimeout_ReturnLast()
    End Function

    Public Function Poll() As Byte
        Dim status As Byte
        Base_SerialPollFromInstrument(status, LastError, 1)
        Return status
    End Function

    Public Function Reset() As Boolean
        Return Base_Reset(LastError)
    End Function

    Public Function Close() As Boolean
        Return Base_Close(LastError) AndAlso Base_TCPIP_Close(LastError)
    End Function
End Class

''' <summary>
''' A Bluetooth tester that keeps its test mode connection between test cases, as a real one does
''' (the simulated tester never connects).
''' </summary>
Public Class ConnectedTester
    Inherits SimulatedBluetoothTester
    Implements IBluetoothTester

    Public Shadows Function CheckConnectStatus() As Boolean Implements IBluetoothTester.CheckConnectStatus
        Return True
    End Function
End Class
