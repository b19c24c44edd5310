Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.Linq

''' <summary>
''' The CSR links as a test case drives them: edr_out_parameters.SendOutCommand with the command
''' tree's default steps, through CSR_USB_Shell and the automation server (test.sh starts it) to the
''' CSR test engine stand-ins. Each test starts from the link configurations that ship with the
''' library (Config\). The shell's state is shared, so these run alone, after the other classes.
''' </summary>
<Collection("CSR links")>
Public Class CsrLinkTests
    Private Shared ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "csr-links")
    Private Const BoxTitle As String = "MessageBoxForm: LorroTro Automation Explorer"

    Public Sub New()
        Directory.CreateDirectory(Dir)
        gsCSRUSB_ConfigPath = Shipped("CSRUSB_Config.xml")
        gsCSRSPI_ConfigPath = Shipped("CSRSPI_Config.xml")
        gsCSRUE_ConfigPath = Shipped("CSRuEnergy_Config.xml")
        If Tree_Interface.tree Is Nothing Then Tree_Interface.loadInterfaceTreeFromFile()
    End Sub

    Private Shared Function Shipped(ByVal name As String) As String
        Dim target As String = Path.Combine(Dir, name)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config", name), target, True)
        Return target
    End Function

    ''' <summary>
    ''' The command as a test case builds it: the tree's step for the link, then the parameters
    ''' TestCaseBase appends (hex: RF channel, and for the transmitter length and payload).
    ''' </summary>
    Friend Shared Function Command(ByVal link As String, ByVal name As String, ByVal parameters As String) As cOutCommands
        Dim result As New cOutCommands With {.sCommandName = name.Replace(" ", ""), .sResultStringInHex = "0x0000",
            .eControlHardware = Tree_Interface.convertHardwareInterfaceFriendlyName_to_Enum(link)}
        result.sCommandInHexStr = Tree_Interface.tree.selectTree_Interface(link).selectInterfaceCommand(name).selectInterfaceCommandStep(0).sSend & parameters
        Return result
    End Function

    Private Shared Function Saved(ByVal file As String, ByVal field As String) As String
        Return XDocument.Load(file).Root.Element(field).Value
    End Function

    ' ---- the job: a receiver test counted by LE Test End, over each link ----

    <Theory>
    <InlineData("CSR - USB", "\\.\csr0")>
    <InlineData("CSR - SPI", "SPIPORT=0")>
    <InlineData("CSR - uEnergy", "UETRANS=0")>
    Public Sub LeTestEndReturnsThePacketsTheReceiverTestCounted(ByVal link As String, ByVal device As String)
        Assert.True(edr_out_parameters.SendOutCommand(Command(link, "LE Reset", "")))
        Assert.True(edr_out_parameters.SendOutCommand(Command(link, "LE Transmitter Test", "132500")))  ' 2440 MHz, 37 bytes, PRBS9
        Assert.True(edr_out_parameters.SendOutCommand(Command(link, "LE Receiver Test", "13")))
        Dim testEnd As cOutCommands = Command(link, "LE Test End", "")
        Assert.True(edr_out_parameters.SendOutCommand(testEnd))
        Assert.InRange(Convert.ToInt32(testEnd.sResultStringInHex.Replace("-", ""), 16), 1, &HFFFF)   ' as fnEndLETest reads it
        ' The shipped configuration names no device: the first command found one and saved it.
        Dim configFile As String = {gsCSRUSB_ConfigPath, gsCSRSPI_ConfigPath, gsCSRUE_ConfigPath}(Array.IndexOf({"CSR - USB", "CSR - SPI", "CSR - uEnergy"}, link))
        Assert.Equal(device, Saved(configFile, "ConnectionString"))
    End Sub

    ' ---- what the job rests on ----

    <DllImport("libc", SetLastError:=True)>
    Private Shared Function unshare(ByVal flags As Integer) As Integer
    End Function

    ''' <summary>
    ''' The link was used (its device is saved), then the server is down as the shell sees it: the
    ''' command runs on a thread in a network namespace of its own (nothing answers on
    ''' localhost:7788 there) and in a new AppDomain (a shell that has no channel yet). Needs root
    ''' (CAP_SYS_ADMIN) for unshare.
    ''' </summary>
    <Theory>
    <InlineData("CSR - USB")>
    <InlineData("CSR - SPI")>
    <InlineData("CSR - uEnergy")>
    Public Sub WithTheServerDownACommandFailsWithTheShellsError(ByVal link As String)
        Assert.True(edr_out_parameters.SendOutCommand(Command(link, "LE Reset", "")))
        Dim thrown As String = Nothing
        Dim worker As New Thread(Sub()
                                     Dim domain As AppDomain = Nothing
                                     Try
                                         If unshare(&H40000000) <> 0 Then Throw New InvalidOperationException("unshare(CLONE_NEWNET): errno " & Marshal.GetLastWin32Error())
                                         domain = AppDomain.CreateDomain("server down", Nothing, AppDomain.CurrentDomain.SetupInformation)
                                         Dim sender = DirectCast(domain.CreateInstanceAndUnwrap(GetType(CsrCommandInDomain).Assembly.FullName, GetType(CsrCommandInDomain).FullName), CsrCommandInDomain)
                                         thrown = sender.Send(link, gsCSRUSB_ConfigPath, gsCSRSPI_ConfigPath, gsCSRUE_ConfigPath)
                                     Catch ex As Exception
                                         thrown = ex.ToString()
                                     Finally
                                         If domain IsNot Nothing Then AppDomain.Unload(domain)
                                     End Try
                                 End Sub)
        worker.Start()
        worker.Join()
        Assert.StartsWith("OUTException: CSR: Error: Failed to establish connection to the automation service: ", thrown)
    End Sub

    ''' <summary>
    ''' 2482 MHz is RF channel 40, outside the LE band: the device refuses the transmitter test and
    ''' the shell reports the link, the command and the device's status in its own words.
    ''' </summary>
    <Theory>
    <InlineData("CSR - USB", "status: 0 ; ihandle: ")>
    <InlineData("CSR - SPI", "Status: 0: Function Error")>
    <InlineData("CSR - uEnergy", "TX Start: -10: Invalid Parameter Passed")>
    Public Sub AChannelOutsideTheBandFailsWithTheDevicesStatus(ByVal link As String, ByVal status As String)
        Dim ex = Assert.Throws(Of OUTException)(Function() edr_out_parameters.SendOutCommand(Command(link, "LE Transmitter Test", "282500")))
        Assert.StartsWith(link & ": Error: Sending command failed: LETransmitterTest" & vbNewLine & "Error with the returned status from the device. status <> ", ex.Message)
        Assert.Contains(status, ex.Message)
    End Sub

    ''' <summary>
    ''' A firmware file is loaded on each uEnergy connect; the chip's answer is only logged, so a file
    ''' it refuses (shorter than the 2-byte CS version) leaves the command to run.
    ''' </summary>
    <Fact>
    Public Sub AFirmwareFileTheChipRefusesIsLoggedAndTheCommandStillRuns()
        Dim firmware As String = Path.Combine(Dir, "short.xbv")
        File.WriteAllBytes(firmware, {&H12})
        CSR_USB_Shell.UE_SaveConnectionString("", "", firmware, 1)
        Assert.True(edr_out_parameters.SendOutCommand(Command("CSR - uEnergy", "LE Reset", "")))
        Assert.Contains("Load Firmware: " & firmware & ": -34: Firmware XBV File Error", CommandLineInterface.sDebugModeLastReceived)
    End Sub

    ' ---- the dialogs ----

    ''' <summary>
    ''' Query lists the device, the test runs (each step answers in a message box), Save writes the
    ''' connection; the uEnergy dialog also uploads a firmware file and saves its path.
    ''' </summary>
    <Theory>
    <InlineData(GetType(ConfigureCSRUSBFileInterface), "ComboBox1", "\\.\csr0", "Button_Query Button_Save Button_Cancel", 2)>
    <InlineData(GetType(ConfigureCSRSPIFileInterface), "ComboBox1", "SPIPORT=0", "Button_Query Button_Save Button_Cancel", 2)>
    <InlineData(GetType(ConfigureCSRuEnergy_FileInterface), "ComboBox_uEnergy_Transport", "UETRANS=0", "Button_uEnergy_Query Button_uenergy_Upload Button_uEnergy_Test Button4", 4)>
    Public Sub TheDialogQueriesTestsAndSavesTheDevice(ByVal type As Type, ByVal combo As String, ByVal device As String, ByVal buttons As String, ByVal boxes As Integer)
        Dim firmware As String = Path.Combine(Dir, "firmware.xbv")
        File.WriteAllBytes(firmware, {&H34, &H12, 0, 0})
        Dim configFile As String = If(type Is GetType(ConfigureCSRUSBFileInterface), gsCSRUSB_ConfigPath, If(type Is GetType(ConfigureCSRSPIFileInterface), gsCSRSPI_ConfigPath, gsCSRUE_ConfigPath))
        Using closer As New ModalCloser(), dialog = DirectCast(Activator.CreateInstance(type), Form)
            Dim firmwareBox = dialog.Controls.Find("TextBox_uEnergy_FirmwareFile", True).FirstOrDefault()
            If firmwareBox IsNot Nothing Then firmwareBox.Text = firmware
            Dim clicks As String() = buttons.Split(" "c)
            dialog.Show()   ' a button clicks only when it can be seen
            DirectCast(dialog.Controls.Find(clicks(0), True)(0), Button).PerformClick()
            Assert.Equal({device}, DirectCast(dialog.Controls.Find(combo, True)(0), ComboBox).Items.Cast(Of String)())
            For Each name In clicks.Skip(1)
                DirectCast(dialog.Controls.Find(name, True)(0), Button).PerformClick()
            Next
            Assert.Equal(Enumerable.Repeat(BoxTitle, boxes), closer.Closed)
        End Using
        Assert.Equal(device, Saved(configFile, "ConnectionString"))
        If type Is GetType(ConfigureCSRuEnergy_FileInterface) Then Assert.Equal(firmware, Saved(configFile, "xbvFirmwareFile"))
    End Sub
End Class

<CollectionDefinition("CSR links", DisableParallelization:=True)>
Public Class CsrLinksCollection
End Class

''' <summary>
''' Sends LE Reset in the AppDomain it is made in and tells what the command threw.
''' </summary>
Public Class CsrCommandInDomain
    Inherits MarshalByRefObject

    Public Function Send(ByVal link As String, ByVal usb As String, ByVal spi As String, ByVal ue As String) As String
        gsCSRUSB_ConfigPath = usb
        gsCSRSPI_ConfigPath = spi
        gsCSRUE_ConfigPath = ue
        Tree_Interface.loadInterfaceTreeFromFile()
        Try
            edr_out_parameters.SendOutCommand(CsrLinkTests.Command(link, "LE Reset", ""))
            Return "nothing"
        Catch ex As Exception
            Return ex.GetType().Name & ": " & ex.Message
        End Try
    End Function
End Class
