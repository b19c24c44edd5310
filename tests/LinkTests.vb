Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The OUT links as a test case uses them: edr_out_parameters with the command tree's default steps.
''' Needs stubs/start-links.sh running (the serial OUT on COM$OUT_SERIAL_PORT in $OUT_SERIAL_DIR, the
''' SSH peer with $OUT_SSH_USER / $OUT_SSH_PASSWORD), stubs/bin on PATH and libptymodem.so preloaded.
''' </summary>
Public Class LinkTests
    Implements IDisposable

    Private Shared ReadOnly Dir As String = If(Environment.GetEnvironmentVariable("OUT_SERIAL_DIR"), Path.Combine(Path.GetTempPath(), "out-links"))
    Private Shared ReadOnly SshUser As String = If(Environment.GetEnvironmentVariable("OUT_SSH_USER"), "outtest")
    Private Shared ReadOnly SshPassword As String = If(Environment.GetEnvironmentVariable("OUT_SSH_PASSWORD"), "outtest")

    ' The ten default commands as the OUT command file holds them, with the parameters TestCaseBase
    ' appends (2440 MHz: channel 0x13, 37 bytes, PRBS9, PHY 1, modulation index 0).
    Private Shared ReadOnly Commands As String(,) = {
        {"Reset", "0x01030C00", "0x040E0401030C00"},
        {"SetEventFilter", "0x01050C03020002", "0x040E0401050C00"},
        {"WriteScanEnable", "0x011A0C0103", "0x040E04011A0C00"},
        {"EnableTestMode", "0x01031800", "0x040E0401031800"},
        {"LEReset", "0x01030C00", "0x040E0401030C00"},
        {"LETransmitterTest", "0x011E2003132500", "0x040E04011E2000"},
        {"LEReceiverTest", "0x011D200113", "0x040E04011D2000"},
        {"LEEnhancedTransmitterTest", "0x0134200413250001", "0x040E0401342000"},
        {"LEEnhancedReceiverTest", "0x01332003130100", "0x040E0401332000"},
        {"LETestEnd", "0x011F2000", "0x040E06011F2000"}}

    Public Sub New()
        Directory.CreateDirectory(Dir)
        Directory.SetCurrentDirectory(Dir)    ' Mono opens "COM<n>" here
        gsEdrErrorLogPath = Dir & "/"         ' the HCI helper's log goes here, and it changes to it
        gsSerialConfigPath = Path.Combine(Dir, "Serial_Config.xml")
        gsEmmiConfigPath = gsSerialConfigPath
        gsBtcliConfigPath = Path.Combine(Dir, "BTCLI_Config.xml")
        gsAdbConfigPath = Path.Combine(Dir, "ADB_Config.xml")
        gsSSH_ConfigPath = Path.Combine(Dir, "SSH_Config.xml")
        Dim port As New CommPort(CInt(If(Environment.GetEnvironmentVariable("OUT_SERIAL_PORT"), "1")), 115200, 8, 1, 0, True, 1000)
        Using f As New FileStream(gsSerialConfigPath, FileMode.Create)
            Dim serializer As New XmlSerializer(GetType(CommPort))
            serializer.Serialize(f, port)
        End Using
        WriteToolConfig("BTCLI_Config.xml", gsBtcliConfigPath, Nothing, Nothing)
        WriteToolConfig("ADB_Config.xml", gsAdbConfigPath, Nothing, Nothing)
        SSH_Shell.SSH_SaveConfiguration("127.0.0.1", SshUser, SshPassword, True)
        Tree_Interface.buildInterfaceTreeNew()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        cHciCommandHelper.Uninitialize()
    End Sub

    ''' <summary>
    ''' Copies the launch settings that ship with the library, the tool named by its full path: the
    ''' shipped name looked up on PATH unless fileName is given.
    ''' </summary>
    Private Shared Sub WriteToolConfig(shipped As String, target As String, fileName As String, arguments As String)
        Dim serializer As New XmlSerializer(GetType(CommandInterface))
        Dim config As CommandInterface
        Using f As FileStream = File.OpenRead(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config", shipped))
            config = serializer.Deserialize(f)
        End Using
        config.FileName = If(fileName, Environment.GetEnvironmentVariable("PATH").Split(":"c).Select(Function(d) Path.Combine(d, config.FileName)).First(AddressOf File.Exists))
        config.Arguments = If(arguments, config.Arguments)
        Using f As New FileStream(target, FileMode.Create)
            serializer.Serialize(f, config)
        End Using
    End Sub

    Private Shared Function Command(link As CONTROL_HARDWARE, index As Integer) As cOutCommands
        ' USB carries no H4 packet type byte (01 before a command, 04 before an event).
        Dim cut As Integer = If(link = CONTROL_HARDWARE.HW_USB, 2, 0)
        Return New cOutCommands With {.eControlHardware = link, .sCommandName = Commands(index, 0), .sCommandInHexStr = Commands(index, 1).Remove(2, cut),
            .sCommandResponseInHex = Commands(index, 2).Remove(2, cut), .sResultStringInHex = "0x0000",
            .eCommandType = If(index = 9, COMMAND_TYPE.QUERYRESULTAPPENDED, COMMAND_TYPE.QUERY)}
    End Function

    ''' <summary>
    ''' Sends the ten commands and checks LE Test End's packet count against the time the last
    ''' receiver test ran: the OUT counts one packet per 625 us.
    ''' </summary>
    Private Shared Sub SendDefaultCommands(link As CONTROL_HARDWARE)
        Dim parameters As New cOutParameterSet With {.Frequency = 2440, .PacketLength = 37, .PHY = 1}
        Dim receiving As New Stopwatch()
        For i As Integer = 0 To 9
            Dim cmd As cOutCommands = Command(link, i)
            If i = 8 Then receiving.Start()
            If i = 9 Then Threading.Thread.Sleep(100)
            Assert.True(edr_out_parameters.SendOutCommand(cmd, parameters), cmd.sCommandName)
            If i = 9 Then Assert.InRange(Convert.ToInt32(cmd.sResultStringInHex.Replace("-", ""), 16), 160, CInt(receiving.ElapsedMilliseconds / 0.625) + 2)
        Next
    End Sub

    <Fact>
    Public Sub Usb()
        SendDefaultCommands(CONTROL_HARDWARE.HW_USB)
    End Sub

    <Fact>
    Public Sub SerialHci()
        SendDefaultCommands(CONTROL_HARDWARE.HW_RS232)
    End Sub

    <Fact>
    Public Sub SerialTwoWire()
        SendDefaultCommands(CONTROL_HARDWARE.HW_TwoWire)
    End Sub

    <Fact>
    Public Sub Btcli()
        SendDefaultCommands(CONTROL_HARDWARE.HW_BTCLI)
    End Sub

    <Fact>
    Public Sub Adb()
        SendDefaultCommands(CONTROL_HARDWARE.HW_ADB)
    End Sub

    <Fact>
    Public Sub Ssh()
        SendDefaultCommands(CONTROL_HARDWARE.HW_SSH)
    End Sub

    <Fact>
    Public Sub EmmiAnswerDecides()
        Assert.True(edr_out_parameters.Sent_EMMI("reset"))
        Assert.False(edr_out_parameters.Sent_EMMI("no_such_command"))   ' the OUT answers ERROR
    End Sub

    <Fact>
    Public Sub SerialTextAnswerIsComparedWithItsByteTagsFilledIn()
        Dim cmd As New cOutCommands With {.eControlHardware = CONTROL_HARDWARE.HW_RS232, .sCommandName = "Reset", .eCommandType = COMMAND_TYPE.QUERY,
            .sCommandInHexStr = "reset<H0D><H0A>", .sCommandResponseInHex = "OK<H0D><H0A>", .sResultStringInHex = "0x0000"}
        Assert.True(edr_out_parameters.SendOutCommand(cmd, New cOutParameterSet()))
    End Sub

    <Fact>
    Public Sub TwoWireAnswerMismatchIsOutError()
        Dim cmd As cOutCommands = Command(CONTROL_HARDWARE.HW_TwoWire, 0)
        cmd.sCommandResponseInHex = "0x8XXX"    ' a reset answers 0x0000
        Dim ex = Assert.Throws(Of OUTException)(Function() edr_out_parameters.SendOutCommand(cmd, New cOutParameterSet(), False, "0x0000", ""))
        Assert.Contains("Received: 0x0000", ex.Message)
    End Sub

    <Fact>
    Public Sub BtcliToolMissingIsPromptedThenOutError()
        WriteToolConfig("BTCLI_Config.xml", gsBtcliConfigPath, Path.Combine(Dir, "no-such-dir", "btcli"), Nothing)
        Using closer As New ModalCloser()
            Dim ex = Assert.Throws(Of OUTException)(Function() edr_out_parameters.SendOutCommand(Command(CONTROL_HARDWARE.HW_BTCLI, 0)))
            Assert.Contains("BTCLI: Error: Unable to locate target launch file." & vbCrLf & "File not found: " & Path.Combine(Dir, "no-such-dir", "btcli"), ex.Message)
            Assert.Equal({"MessageBoxForm: Failed to Launch"}, closer.Closed.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AdbDeviceNotFoundIsOutError()
        ' A launch whose output is adb's answer when no device is attached.
        WriteToolConfig("ADB_Config.xml", gsAdbConfigPath, "/bin/sh", "-c ""echo error: device not found""")
        CommandLineInterface.Uninitialize()    ' an ADB session left open is not launched again
        Dim ex = Assert.Throws(Of OUTException)(Function() edr_out_parameters.SendOutCommand(Command(CONTROL_HARDWARE.HW_ADB, 0)))
        Assert.StartsWith("ADB: Error: Failed to connect to OUT.", ex.Message)
    End Sub

    <Fact>
    Public Sub SshWrongPasswordReportsBothAttempts()
        SSH_Shell.SSH_SaveConfiguration("127.0.0.1", SshUser, SshPassword & "-wrong", True)
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() edr_out_parameters.SendOutCommand(Command(CONTROL_HARDWARE.HW_SSH, 0)))
        Assert.Matches("^Method 1 Error: SshAuthenticationException\s+Message: .+\s+Method 2 Error: SshAuthenticationException\s+Message: ", ex.Message)
    End Sub

    <Fact>
    Public Sub SshSecondCommandReusesConnection()
        Dim clients As New List(Of String)
        For i As Integer = 1 To 2
            Assert.True(edr_out_parameters.SendOutCommand(Command(CONTROL_HARDWARE.HW_SSH, 0), New cOutParameterSet(), False, "echo $SSH_CLIENT", ""))
            clients.Add(CommandLineInterface.sDebugModeLastReceived)
        Next
        Assert.StartsWith("127.0.0.1 ", clients(0))   ' address, client port, server port
        Assert.Equal(clients(0), clients(1))
    End Sub
End Class
