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

    ''' <summary>
    ''' Becomes gsStartPath, so the driver logs that the tests read (the gpiblog folder and the GPIB
    ''' log text file) are written here.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "instr-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The outputs the loaders fill ByRef. A fresh instance per test means each test starts with
    ''' them all Nothing.
    ''' </summary>
    Private sa As ISignalAnalyzer, sg As ISignalGenerator, bt As IBluetoothTester, su As ISwitchUnit, pm As IPowerMeter, sgh As ISignalGenerator, ps As IPowerSupply

    ''' <summary>
    ''' Field initializers run before the constructor body, so this captures the two globals before
    ''' New overwrites them, and Dispose puts them back.
    ''' </summary>
    Private ReadOnly mGlobals As String() = {gsStartPath, gsTestInstrumentPath}

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        gsStartPath = mFolder
        ' TestFolder is the test output folder, ending with one separator.
        gsTestInstrumentPath = TestFolder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        gsStartPath = mGlobals(0)
        gsTestInstrumentPath = mGlobals(1)
        ' Cleared here as well, so a test that fails between setting and clearing it does not
        ' leave it set for the next test.
        gbSkipCBTReset = False
        Directory.Delete(mFolder, True)
    End Sub

    <Fact>
    Public Sub TheExampleConfigurationLoadsEveryInstrument()
        ' The path climbs four folders up from the output folder to the example data.
        Dim config = DirectCast(LoadConfigurationFromXml(TestFolder & "../../../../002_welretoute/example/data/Simulation.xml", GetType(cInstrumentConfiguration)), cInstrumentConfiguration)
        Dim tc As New LoaderCase(True, config)
        ' Cancel is queued for any modal window, and Assert.Empty then proves that loading the
        ' example showed none.
        Using answers As New DialogAnswers(DialogResult.Cancel)
            Assert.True(tc.LoadTestInstruments(config, "", sa, sg, bt, su, pm, sgh))
            Assert.Empty(answers.Answered)
        End Using
        Assert.True(tc.LoadPowerSupply(config, "", ps))
        For Each name In {"Bluetooth Tester", "Signal Analyzer", "Signal Generator", "Switch Unit", "Power Meter", "Power Supply"}
            ' The report must name every instrument role.
            Assert.Contains("Initialization of " & name & " (Simulated ", tc.UI.Report)
        Next
        ' The two signal generator slots must be filled by separate objects.
        Assert.NotSame(sg, sgh)
        ' The close order differs from the load order, and Nothing fills the third slot.
        Assert.True(tc.CloseInstruments("", sa, sg, Nothing, bt, su, sgh, pm))
    End Sub

    <Fact>
    Public Sub AGpibDriverLoadsAndTalksThroughTheGpibLibraryAndLogsItsCommands()
        ' The power supply is this assembly's GpibPowerSupply at GPIB address 7. With False,
        ' LoaderCase leaves mi_USB_KEY_TYPE as it was.
        Dim config = BenchConfiguration(BenchEntry("BT", SimDll, "127.0.0.1"), BenchEntry("PS", TestDll, "GPIB0::7::INSTR"))
        Dim tc As New LoaderCase(False, config)
        Assert.True(tc.LoadPowerSupply(config, "", ps))
        ' The "at 7" in the report shows that Configuration parsed the address out of
        ' "GPIB0::7::INSTR".
        Assert.Contains("Initialization of Power Supply (GPIB power supply at 7): OK.", tc.UI.Report)
        Dim driver = DirectCast(ps, GpibPowerSupply), answer As String = ""
        ' The log file is expected at mFolder\gpiblog\<DeviceName>.txt, so the folder is made
        ' first.
        Directory.CreateDirectory(Path.Combine(mFolder, "gpiblog"))
        ' SaveGPIBLog is Shared. The Finally turns it off even if a write throws, so later tests
        ' do not log.
        cGpibBaseClass.SaveGPIBLog = True
        Try
            Assert.True(driver.WriteToInstrument("*CLS"))
            Assert.True(driver.WriteToInstrument("*IDN?"))
        Finally
            cGpibBaseClass.SaveGPIBLog = False
        End Try
        ' (?s) lets . match across lines, and the pattern requires *CLS to be logged before *IDN?.
        Assert.Matches("(?s)\*CLS.*\*IDN\?", File.ReadAllText(Path.Combine(mFolder, "gpiblog", driver.DeviceName & ".txt")))
        ' Reads the reply to the *IDN? query written above.
        Assert.True(driver.ReadFromInstrument(answer))
        Assert.Equal("Simulated,GPIB0::7::96,0,1.0" & vbLf, answer)
        Assert.True(driver.Reset())
        driver.GoToLocal()
        Assert.True(driver.Close())
        ' After Close every write fails and leaves this message in LastError.
        Assert.False(driver.WriteToInstrument("*RST"))
        Assert.Equal("Interface not initialized.", driver.LastError)
    End Sub

    <Fact>
    Public Sub ASimulationOnlyTestCaseRefusesARealDriverBeforeItIsInitialized()
        ' Same bench as the GPIB test above, but the case is simulation-only.
        Dim config = BenchConfiguration(BenchEntry("BT", SimDll, "127.0.0.1"), BenchEntry("PS", TestDll, "GPIB0::7::INSTR"))
        Dim tc As New LoaderCase(True, config), message As String = ""
        Assert.False(tc.LoadPowerSupply(config, message, ps))
        ' The failure text goes to the ByRef message, and the licence note goes to the report.
        Assert.Contains("ERROR: Initialization of Power Supply: Failed", message)
        Assert.Contains("Your license only supports simulated test equipments.", tc.UI.Report)
        ' ps is set even though the load failed, and since it was never initialized its write
        ' fails.
        Assert.False(CType(ps, IInstrumentBase).WriteToInstrument("*RST"))
    End Sub

    <Fact>
    Public Sub AMissingDriverIsReportedAndTheOperatorChoosesToGoOn()
        ' No driver file named Missing.dll is expected; the power meter uses the simulated driver.
        Dim config = BenchConfiguration(BenchEntry("SA", "Missing.dll", "GPIB0::20::INSTR"), BenchEntry("PM", SimDll, "GPIB0::13::INSTR"))
        Dim tc As New LoaderCase(True, config)
        Using answers As New DialogAnswers(DialogResult.OK)
            Assert.True(tc.LoadTestInstruments(config, "", sa, sg, bt, su, pm, sgh))
            ' Exactly one window, a message box titled gsPopupTitle, is shown and answered OK, and
            ' loading goes on.
            Assert.Equal({"MessageBoxForm: " & gsPopupTitle}, answers.Answered)
        End Using
        Assert.Contains("SA: ERROR: Initialization of signal analyzer: failed", tc.UI.Report)
        ' The slot of the failed instrument stays Nothing, while the power meter after it still
        ' loads.
        Assert.Null(sa)
        Assert.Contains("Initialization of Power Meter (Simulated Power Meter (GPIB0::13::INSTR)): OK.", tc.UI.Report)
    End Sub

    <Fact>
    Public Sub ASecondLoadReusesAConnectedBluetoothTesterOnlyWhenItsResetIsSkipped()
        Dim config = BenchConfiguration(BenchEntry("BT", TestDll, "127.0.0.1"), BenchEntry("PS", SimDll, "GPIB0::5::INSTR"))
        Dim first As IBluetoothTester = Nothing, tc As New LoaderCase(True, config)
        Using answers As New DialogAnswers(DialogResult.Cancel)
            ' A separate case fills `first`, so the second load below starts with bt still
            ' Nothing.
            Assert.True(New LoaderCase(True, config).LoadTestInstruments(config, "", sa, sg, first, su, pm, sgh))
            gbSkipCBTReset = True
            Assert.True(tc.LoadTestInstruments(config, "", sa, sg, bt, su, pm, sgh))
            ' With gbSkipCBTReset set, the second case reuses the same tester object and reports
            ' it as Skipped.
            Assert.Same(first, bt)
            Assert.Contains("Initialization of Bluetooth Tester (Simulated Bluetooth Tester (127.0.0.1)): Skipped.", tc.UI.Report)
            gbSkipCBTReset = False
            ' Once the flag is cleared, a fresh load builds a new tester object.
            Assert.True(New LoaderCase(True, config).LoadTestInstruments(config, "", sa, sg, bt, su, pm, sgh))
            Assert.NotSame(first, bt)
        End Using
    End Sub

    <Fact>
    Public Sub AVisaDriverInitializesWritesReadsAndQueriesThroughTheVisaLibrary()
        ' The constructor sets TCP/IP as the IO type and stores the address.
        Dim driver As New TcpipDriver("127.0.0.1")
        Assert.True(driver.Supports(InstrumentIOConfigurationTypes.TCPIP))
        Assert.False(driver.Supports(InstrumentIOConfigurationTypes.GPIB))
        Assert.True(driver.Initialize())
        Assert.Equal("Simulated,TCPIP0::127.0.0.1::inst0::INSTR,0,1.0", driver.WriteAndRead("*IDN?"))
        ' The reply to *IDN? was already consumed by WriteAndRead.
        Assert.False(driver.Read())              ' nothing is pending: the read times out
        Assert.Equal("1", driver.Query("*RST;*OPC?"))
        ' Timeout returns the name of the timeout last set.
        Assert.Equal("T3s", driver.Timeout("T3s"))
        ' AndAlso stops at the first failing step, so later close steps run only if the earlier
        ' ones succeed.
        Assert.True(driver.ResetAndClose())
        Assert.Contains("VISA instrument at 127.0.0.1 - Write - 2: *IDN?", File.ReadAllText(Path.Combine(mFolder, "LorroTro.BluetoothRFTestSolution.GPIB.Log.txt")))
    End Sub

    <Fact>
    Public Sub AGpibDriverInitializedWithoutResetAsksTheInstrumentWhoItIs()
        Dim driver As New HwioGpibDriver(7)
        Assert.True(driver.InitializeWithoutReset())
        ' InitializeWithoutReset reads the instrument's identity, and the read is logged with its
        ' reply.
        Assert.Contains("GPIB instrument at 7 - Read - 1: Simulated,GPIB0::7::96,0,1.0", File.ReadAllText(Path.Combine(mFolder, "LorroTro.BluetoothRFTestSolution.GPIB.Log.txt")))
    End Sub
End Class

''' <summary>
''' Instrument configurations of the simulated drivers and of the drivers in this assembly.
''' </summary>
Friend Module TestBench
    Friend Const SimDll As String = "SimulatedInstruments.dll"
    ''' <summary>
    ''' The file name of this test assembly, so a configuration can point the loader at the drivers
    ''' defined below.
    ''' </summary>
    Friend ReadOnly TestDll As String = Path.GetFileName(GetType(GpibPowerSupply).Assembly.Location)
    ''' <summary>
    ''' TrimEnd removes any trailing separators and exactly one is added back, so TestFolder &amp; a
    ''' relative path always joins correctly.
    ''' </summary>
    Friend ReadOnly TestFolder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar

    ''' <summary>
    ''' An address starting with "GPIB" makes a GPIB entry, any other a TCP/IP entry.
    ''' </summary>
    Friend Function BenchEntry(name As String, dll As String, address As String) As Instrument
        Return New Instrument With {.InstrumentName = name, .InstrumentDllFile = dll, .InstrumentGPIBConfiguration = address, .InstrumentTCPIPConfiguration = address,
            .InstrumentIOConfiguration = If(address.StartsWith("GPIB"), InstrumentIOConfigurationTypes.GPIB, InstrumentIOConfigurationTypes.TCPIP)}
    End Function

    Friend Function BenchConfiguration(ParamArray entries As Instrument()) As cInstrumentConfiguration
        ' InstrumentCount always equals the number of entries passed.
        Return New cInstrumentConfiguration With {.Instruments = entries, .InstrumentCount = entries.Length, .InstrumentConfigurationFileName = "Bench.xml"}
    End Function
End Module

''' <summary>
''' Answers, in order, the modal windows (dialogs, message boxes) that the code shows on this
''' thread, then OK; each answered window is listed as "type: title".
''' </summary>
Friend Class DialogAnswers
    Implements IDisposable
    ''' <summary>
    ''' One "TypeName: caption" entry per answered window, in the order they were answered.
    ''' </summary>
    Public ReadOnly Answered As New List(Of String)
    Private ReadOnly mAnswers As Queue(Of DialogResult)
    ''' <summary>
    ''' A Forms timer ticks through whatever message loop is running, including a modal dialog's, so
    ''' it can answer from inside ShowDialog.
    ''' </summary>
    Private ReadOnly mTimer As New Windows.Forms.Timer With {.Interval = 100}
    ''' <summary>
    ''' A form still open on the next tick, before its modal loop ends, is neither answered nor
    ''' listed a second time.
    ''' </summary>
    Private mLast As Form

    Public Sub New(ParamArray answers As DialogResult())
        mAnswers = New Queue(Of DialogResult)(answers)
        AddHandler mTimer.Tick, AddressOf Answer
        mTimer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        ' The most recently opened modal form, or Nothing if none is open.
        Dim form As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
        If form Is Nothing OrElse form Is mLast Then Return
        mLast = form
        Answered.Add(form.GetType().Name & ": " & form.Text)
        ' Setting DialogResult ends a modal form's loop. Once the queue is empty every later
        ' window gets OK: DialogAnswers(Cancel) answers the first window Cancel and the second OK.
        form.DialogResult = If(mAnswers.Count > 0, mAnswers.Dequeue(), DialogResult.OK)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing stops the ticks, so windows opened after the Using block are not answered.
        mTimer.Dispose()
    End Sub
End Class

''' <summary>
''' A test case made for the simulation-only key or not, with the host's log window.
''' </summary>
Friend Class LoaderCase
    Inherits PlainTestCase
    ''' <summary>
    ''' Collects everything the test case writes through AddTextToLog, for the tests to search.
    ''' </summary>
    Public ReadOnly UI As New ReportUI

    Public Sub New(simulationOnly As Boolean, configuration As cInstrumentConfiguration)
        ' Only a simulation-only case changes the key type; otherwise the field keeps its existing
        ' value.
        If simulationOnly Then mi_USB_KEY_TYPE = bt_edr_base.USB_KEY_BT_SIM
        ' Both are set in the constructor, before any test calls the loading methods.
        UserInterface = UI
        InstrumentConfiguration = configuration
    End Sub

    Protected Overrides Function DoTestStep(TestStepIndex As Integer) As Boolean
        ' No test steps run; every step reports success.
        Return True
    End Function
End Class

''' <summary>
''' A test case with no skip flags and no custom parameters; the tests' cases build on it.
''' </summary>
Friend MustInherit Class PlainTestCase
    Inherits TestCaseBase

    ''' <summary>
    ''' No skip flags are set.
    ''' </summary>
    Protected Overrides Sub SetSkiperFlags()
    End Sub

    Public Overrides ReadOnly Property TestGroup As eTestGroupType
        Get
            Return eTestGroupType.UN_SKIPABLE
        End Get
    End Property

    Public Overrides Function GetCustomParameterLabel(Index As Integer) As String
        Return ""
    End Function

    Public Overrides Function GetCustomParameterStrings(Index As Integer) As String()
        Return {}
    End Function

    Public Overrides Function GetCustomParameterValue(Index As Integer, Value As Integer) As String
        Return ""
    End Function
End Class

''' <summary>
''' The host's log window: keeps the report; the rest is not needed here.
''' </summary>
Friend Class ReportUI
    Implements IUserInterface
    ''' <summary>
    ''' Each logged text is followed by CRLF, and the tests search it with Assert.Contains.
    ''' </summary>
    Public Report As String = ""
    Public Property Enable As Boolean Implements IUserInterface.Enable

    Public Function AddTextToLog(text As String) As Boolean Implements IUserInterface.AddTextToLog
        Report &= text & vbCrLf
        Return True
    End Function

    ''' <summary>
    ''' skipReturn is ignored, so the two-argument form also ends each line with CRLF.
    ''' </summary>
    Private Function AddTextToLog(text As String, skipReturn As Boolean) As Boolean Implements IUserInterface.AddTextToLog
        Return AddTextToLog(text)
    End Function

    ''' <summary>
    ''' One function implements all these parameterless members, each doing nothing and returning
    ''' True.
    ''' </summary>
    Private Function Done() As Boolean Implements IUserInterface.PasteClipBoard, IUserInterface.StartNewLog, IUserInterface.OpenLog, IUserInterface.CloseMessagetoUser, IUserInterface.ClearDetailedLog, IUserInterface.PauseTestMethod, IUserInterface.ResumeTestMethod, IUserInterface.StopTestMethod, IUserInterface.TestRunning, IUserInterface.ShowReport
        Return True
    End Function

    Private Function Done(text As String) As Boolean Implements IUserInterface.AddToDetailedLog
        Return True
    End Function

    Private Function Done(flag As Boolean) As Boolean Implements IUserInterface.SaveLog, IUserInterface.ClearLog
        Return True
    End Function

    Private Function Done(text As String, wait As Boolean, cancel As Boolean) As Boolean Implements IUserInterface.ShowMessageToUser
        Return True
    End Function

    Private Function Done(question As String, ByRef yes As Boolean) As Boolean Implements IUserInterface.QuestionToUser
        Return True
    End Function

    Private Function Done(f As Font, allText As Boolean) As Boolean Implements IUserInterface.ChangeFont
        Return True
    End Function

    Private Function Done(color As Color) As Boolean Implements IUserInterface.ChangeForeColor
        Return True
    End Function

    Private Function Done(definition As cTestDefinition, prompt As Boolean) As Boolean Implements IUserInterface.StartTestMethod
        Return True
    End Function

    Private Function CurrentFont() As Font Implements IUserInterface.GetCurrentFont
        ' Returns Nothing instead of a font.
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

    Public Event ErrorOccurred(ErrorString As String) Implements IPowerSupply.ErrorOccurred
    Public Event CommandDone(InfoString As String) Implements IPowerSupply.CommandDone
    ''' <summary>
    ''' Every Base_ call below receives this as its error text, and tests read it after a failure.
    ''' </summary>
    Public LastError As String = ""
    ''' <summary>
    ''' Voltage and Current share this one stored value.
    ''' </summary>
    Private Property Setting As Double Implements IPowerSupply.Voltage, IPowerSupply.Current

    Public Overrides ReadOnly Property DeviceName As String Implements IInstrumentBase.DeviceName
        Get
            ' myGpibAddress is set by Configuration, so the name reads "at 0" or similar until
            ' that has run.
            Return "GPIB power supply at " & myGpibAddress
        End Get
    End Property

    Public Sub Configuration(RFPortType As InstrumentRFPortConfigurationTypes, IOType As InstrumentIOConfigurationTypes, InstrumentConfiguration As String) Implements IInstrumentBase.Configuration
        ' "GPIB0::7::INSTR" splits on ':' into GPIB0, "", 7, "", INSTR, and index 2 gives 7. Fewer
        ' than three parts, or a non-numeric part, makes this throw.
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

    Public Function IOTimeout(timeout As String) As Boolean Implements IInstrumentBase.IOTimeout
        Return Base_IOTimeout(timeout, LastError)
    End Function

    Public Function WriteToInstrument(command As String) As Boolean Implements IInstrumentBase.WriteToInstrument
        Return Base_WriteToInstrument(command, LastError)
    End Function

    Public Function ReadFromInstrument(ByRef answer As String) As Boolean Implements IInstrumentBase.ReadFromInstrument
        Return Base_ReadFromInstrument(answer, LastError)
    End Function

    Public Function SerialPollFromInstrument(timeoutSeconds As Integer) As String Implements IInstrumentBase.SerialPollFromInstrument
        Dim status As Byte
        ' Gives the status byte as decimal text, or an empty string when the poll fails.
        Return If(Base_SerialPollFromInstrument(status, LastError, timeoutSeconds), status.ToString(), "")
    End Function

    Public Sub GoToLocal()
        Base_GoToLocal()
    End Sub

    Public ReadOnly Property Simulated As Boolean Implements IInstrumentBase.Simulated
        Get
            ' Reports itself as a real, not simulated, instrument.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' These three members throw NotSupportedException instead of returning.
    ''' </summary>
    Private Function NotSupported() As Boolean Implements IPowerSupply.PowerOn, IPowerSupply.PowerOff, IInstrumentBase.Configure
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' MaxVoltage and MaxCurrent share this read-only property, which is never assigned and so
    ''' stays 0.
    ''' </summary>
    Private ReadOnly Property Limit As Double Implements IPowerSupply.MaxVoltage, IPowerSupply.MaxCurrent

    Private Function SelfTest() As SelfTestResult Implements IInstrumentBase.SelfTest
        Return Base_SelfTest(LastError)
    End Function

    Private Function Calibrate() As CalibrationResult Implements IInstrumentBase.Calibrate
        Return Base_Calibrate(LastError)
    End Function

    ''' <summary>
    ''' All five text members share one property, which is never assigned and so stays Nothing.
    ''' </summary>
    Private ReadOnly Property Texts As String Implements IInstrumentBase.ShortName, IInstrumentBase.Version, IInstrumentBase.Description, IInstrumentBase.DefaultConfigurationString, IInstrumentBase.ShortDescription

    Private ReadOnly Property IO As InstrumentIOConfigurationTypes = InstrumentIOConfigurationTypes.GPIB Implements IInstrumentBase.SupportedIO

    Private ReadOnly Property Ports(instrumentType As String) As InstrumentRFPortConfigurationTypes Implements IInstrumentBase.SupportedRFPorts
        Get
            ' Gives None whatever instrument type is asked for.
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

    Public Sub New(address As String)
        ' TCP/IP is chosen as the IO type before the address is stored.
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

    Public Function WriteAndRead(command As String) As String
        ' Returns the answer text itself rather than a success flag.
        Return WriteGpib(command)
    End Function

    Public Function Query(command As String) As String
        Return Base_QueryRWInstrument(command, LastError)
    End Function

    Public Function Read() As Boolean
        ' An empty string is passed as the answer and the text read is not kept; only success or
        ' failure is returned.
        Return Base_ReadFromInstrument("", LastError)
    End Function

    Public Function Supports(io As InstrumentIOConfigurationTypes) As Boolean
        Return isIOSupported(io)
    End Function

    Public Function Timeout(name As String) As String
        Base_IOTimeout(name, LastError)
        ' The result of setting the timeout is ignored; the caller gets whatever
        ' Base_IOTimeout_ReturnLast reports.
        Return Base_IOTimeout_ReturnLast()
    End Function

    Public Function ResetAndClose() As Boolean
        ' Short-circuits, so a failed reset leaves both close calls unmade.
        Return Base_Reset(LastError) AndAlso Base_Close(LastError) AndAlso Base_TCPIP_Close(LastError)
    End Function
End Class

''' <summary>
''' A driver on the GPIB interface built on cHWIOBaseClass, initialized without a reset.
''' </summary>
Public Class HwioGpibDriver
    Inherits cHWIOBaseClass
    Public LastError As String = ""

    Public Sub New(address As Integer)
        myIOConfig = InstrumentIOConfigurationTypes.GPIB
        ' Given as a plain number, without the "GPIB0::" text that GpibPowerSupply parses.
        myGpibAddress = address
    End Sub

    Public Overrides ReadOnly Property SupportedIO As InstrumentIOConfigurationTypes
        Get
            Return InstrumentIOConfigurationTypes.GPIB
        End Get
    End Property

    Public Overrides ReadOnly Property DeviceName As String
        Get
            Return "GPIB instrument at " & myGpibAddress
        End Get
    End Property

    Public Function InitializeWithoutReset() As Boolean
        Return Base_Initialize_no_Reset(LastError)
    End Function
End Class

''' <summary>
''' A Bluetooth tester that keeps its test mode connection between test cases, as a real one does
''' (the simulated tester never connects).
''' </summary>
Public Class ConnectedTester
    Inherits SimulatedBluetoothTester
    Implements IBluetoothTester

    ''' <summary>
    ''' Shadows hides the base method and re-implements the interface member here. Calls through
    ''' IBluetoothTester get True, while calls through a SimulatedBluetoothTester reference still
    ''' reach the base method.
    ''' </summary>
    Public Shadows Function CheckConnectStatus() As Boolean Implements IBluetoothTester.CheckConnectStatus
        Return True
    End Function
End Class
