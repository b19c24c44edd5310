Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Each form of the library constructs under Xvfb: no missing resource, and no message box,
''' since the configuration files the dialogs read are written first.
''' </summary>
<Collection("Explorer")>
Public Class FormsTests
    Implements IDisposable

    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "forms-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        GiveConfigFiles(mFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mFolder, True)
    End Sub

    ''' <summary>
    ''' Points the link configuration paths and the tree folder at folder and writes each file
    ''' there through the library's own save functions.
    ''' </summary>
    Friend Shared Sub GiveConfigFiles(ByVal folder As String)
        Directory.CreateDirectory(folder)
        folder &= Path.DirectorySeparatorChar
        gsTreeFolderPath = folder
        gsBtcliConfigPath = folder & "BTCLI_Config.xml"
        gsAdbConfigPath = folder & "ADB_Config.xml"
        gsSSH_ConfigPath = folder & "SSH_Config.xml"
        gsCSRUSB_ConfigPath = folder & "CSRUSB_Config.xml"
        gsCSRSPI_ConfigPath = folder & "CSRSPI_Config.xml"
        gsCSRUE_ConfigPath = folder & "CSRuEnergy_Config.xml"
        WriteConfigurationToXml(gsBtcliConfigPath, New CommandInterface("btcli", "", 5))
        WriteConfigurationToXml(gsAdbConfigPath, New CommandInterface("adb", "shell", 5))
        SSH_Shell.SSH_SaveConfiguration("127.0.0.1", "outtest", "", True)
        CSR_USB_Shell.USB_SaveConnectionString("")
        CSR_USB_Shell.SPI_SaveConnectionString("")
        CSR_USB_Shell.UE_SaveConnectionString("", "", "", 1)
    End Sub

    <Fact>
    Public Sub EachFormConstructsWithoutAMessageBox()
        If Tree_Interface.tree Is Nothing Then Tree_Interface.loadInterfaceTreeFromFile()
        Dim picture As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RFPC Resources", "_connections", "connections1.png")
        Using closer As New ModalCloser()
            Dim forms As Form() = {New ConfigFileInterface("BTCLI"), New ConfigFileInterfaceADB(), New ConfigureCSRUSBFileInterface(),
                                   New ConfigureCSRSPIFileInterface(), New ConfigureCSRuEnergy_FileInterface(), New ConfigureSSH_FileInterface(),
                                   New cOUT_Command_Definition_Dialog("", False), New cRFPath_Compensation_Dialog1(picture, "Connect", "RF path"),
                                   New cRFPath_Compensation_PopupDialog_Error("1", "2", "3"), New cChartForm()}
            For Each form As Form In forms
                form.Dispose()
            Next
            Assert.Empty(closer.Closed)
        End Using
    End Sub
End Class
