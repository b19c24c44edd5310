' Sends a fixed set of five radio-test commands to a device over one of three hardware paths, USB,
' SPI or uEnergy. Every device call goes through a WCF channel to a local automation service, not
' through a direct library call. SendHCICommand picks the path from the command's hardware
' setting. Each path checks the command name, then opens a test-engine handle from a connection
' string kept in an XML config file. If that fails, it lists the available devices, opens the
' first one and saves it. The handles live in shared fields, so the open step, the test calls and
' the close in SendHCICommand's Finally block must run in that order, one command at a time.
' Device failures are thrown as GenericException, and each call's status is written to
' sDebugModeLastReceived.
Imports System.ServiceModel
Imports System.Runtime.InteropServices
''' <summary>
''' Every member is Shared, so the whole program shares one service channel and one handle per path;
''' two commands running at once would use the same handle fields.
''' </summary>
Public Class CSR_USB_Shell
    ''' <summary>
    ''' Kept only so Initialize can abort the previous factory when it builds a replacement.
    ''' </summary>
    Private Shared _Scf As ChannelFactory(Of LorroTro.AutomationInterface.Contract.IAutomationInterfaceService)
    ''' <summary>
    ''' Nothing until Initialize first runs. checkServiceChannelIsActive uses the exception this
    ''' causes to trigger that first Initialize.
    ''' </summary>
    Private Shared _ServiceChannel As LorroTro.AutomationInterface.Contract.IAutomationInterfaceService

    ' ======================================
    ' IPC Service Channel Initialization
    ' ======================================

    Public Shared Sub Initialize()
        ' Builds a new proxy to the automation service at TCP port 7788 on the local machine.
        ' NetTcpBinding reads the settings named customTcpBinding from the application
        ' configuration. The service's own Initialize is called before any device call. Setting
        ' ihandle to zero here means the next connect step starts with no open handle. ihandle_uE
        ' is not reset here.
        Dim addy As String = "net.tcp://localhost:7788/Launch"
        If _Scf IsNot Nothing Then _Scf.Abort() ' the factory of a channel being replaced
        _Scf = New ChannelFactory(Of LorroTro.AutomationInterface.Contract.IAutomationInterfaceService)(New ServiceModel.NetTcpBinding("customTcpBinding"), addy)
        _ServiceChannel = _Scf.CreateChannel
        _ServiceChannel.Initialize()
        ihandle = Nothing
    End Sub

    ''' <summary>
    ''' Chooses the path from the hardware setting. Each path either returns SEND_RESULT.OK or
    ''' throws, and writes results back through the ByRef rCommand. A GenericException is thrown
    ''' again as OUTException, which keeps only the message text; other exceptions pass through. For
    ''' a hardware value outside the three cases nothing is sent, and the function reaches the final
    ''' Return with ERROR_UNKNOWN.
    ''' </summary>
    Public Shared Function SendHCICommand(ByRef rCommand As cOutCommands) As SEND_RESULT
        Dim nReturnStatus As SEND_RESULT = SEND_RESULT.ERROR_UNKNOWN
        Dim sInputCommand As String = rCommand.sCommandInHexStr


        Try
            Select Case rCommand.eControlHardware
                Case CONTROL_HARDWARE.HW_CSRUSB
                    Return sendHciCommand_USB(rCommand)
                Case CONTROL_HARDWARE.HW_CSRSPI
                    Return sendHciCommand_SPI(rCommand)
                Case CONTROL_HARDWARE.HW_CSRuEnergy
                    Return sendHciCommand_UE(rCommand)
                Case Else
            End Select
        Catch ex As GenericException
            Throw New OUTException(ex.Message)
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs however the path ended, so each command opens and closes its own handle and no
            ' handle is kept from one command to the next. The close is attempted even when the
            ' open returned zero.
            Try
                Select Case rCommand.eControlHardware
                    Case CONTROL_HARDWARE.HW_CSRUSB
                        CSR_TEDirect_USB_closeTestEngine(ihandle)
                    Case CONTROL_HARDWARE.HW_CSRSPI
                        CSR_TEDirect_SPI_closeTestEngine(ihandle)
                    Case CONTROL_HARDWARE.HW_CSRuEnergy
                        CSR_TEDirect_uEnergy_uetClose(ihandle_uE)
                End Select
            Catch ' a dead service channel must not replace the command's own error
            End Try
            ihandle = 0 : ihandle_uE = IntPtr.Zero ' closed: the next connect step opens afresh
        End Try

        ' Reached only when no Case matched, because each path either returns or throws.
        Return nReturnStatus
    End Function

    ' ======================================
    ' USB Transport
    ' ======================================
    Private Shared interface_name As String
    ''' <summary>
    ''' Test-engine handle shared by the USB and SPI paths; zero means nothing is open. The connect
    ''' steps set it, and both Initialize and the Finally block in SendHCICommand set it back to
    ''' zero.
    ''' </summary>
    Private Shared ihandle As UInteger
    ''' <summary>
    ''' Passed ByRef as the first argument to both transport-listing calls; the code shown never
    ''' assigns it, so it holds only what those calls write back.
    ''' </summary>
    Private Shared maxLen As UShort
    Private Shared CSRSPI_comConfigxml_path As String

    ''' <summary>
    ''' Opens a USB handle, runs the radio-test calls for the command, and throws GenericException
    ''' unless the handle is nonzero and the final status equals 1. status starts at 0, so only the
    ''' code below can make the command pass.
    ''' </summary>
    Private Shared Function sendHciCommand_USB(ByRef rCommand As cOutCommands) As SEND_RESULT
        Dim status As Integer = 0
        Dim command_disable_reset_radiotest As UShort = 0
        Dim command_reset_radiotest As UShort = 1
        Dim command_enable_radiotest As UShort = 2
        ' Radio parameters used when the command's hex string is too short to carry them.
        Dim radioChannel As Byte = 1
        Dim txLength As Byte = 37
        Dim txPayload As Byte = 0
        Dim usbTimeout As Integer = 1000
        Dim directModePacketCount As UShort = 1
        Dim sError As String

        ' Rejects any name outside the five handled ones before the service or the device is used.
        ' The empty Case bodies only let those names through.
        Select Case rCommand.sCommandName
            Case gs_CommandName_Classic_Reset
            Case gs_CommandName_LE_Reset
            Case gs_CommandName_LE_TxTest
            Case gs_CommandName_LE_RxTest
            Case gs_CommandName_LE_TestEnd
            Case Else
                Throw New GenericException("CSR - USB: Error: Command not supported: " & rCommand.sCommandName & vbNewLine)
        End Select

        ' Leaves ihandle nonzero if either the saved device or a listed device opened, and zero
        ' otherwise. Throws if the automation service cannot be reached.
        USB_LoadParameters_TryConnect()

        ' ======================================
        ' Some devices only have ONE test mode
        '   DirectTest or LEDirectTest
        ' determine the command type.
        ' ======================================
        If ihandle Then
            ' Reached only with a nonzero handle, because the UInteger test above converts to True
            ' when nonzero. Both reset commands set status to command_reset_radiotest, which is 1
            ' and equals the success value tested below, so they pass without any device call.
            Select Case rCommand.sCommandName
                Case gs_CommandName_Classic_Reset
                    status = command_reset_radiotest
                Case gs_CommandName_LE_Reset
                    status = command_reset_radiotest
                Case gs_CommandName_LE_TxTest
                    ' The last six hex characters hold three two-character fields in the order
                    ' channel, length, payload. For example, a string ending in 0A2500 gives the
                    ' pairs 0A, 25 and 00. A shorter string keeps the defaults above.
                    If rCommand.sCommandInHexStr.Length >= 6 Then
                        radioChannel = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 6, 2))
                        txLength = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 4, 2))
                        txPayload = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 2, 2))
                    End If
                    ' Command value 2 with the three values taken from the string or the defaults.
                    ' This call's status is the one tested below.
                    status = _ServiceChannel.CSR_TEDirect_USB_radiotestBle(ihandle, command_enable_radiotest, radioChannel, txLength, txPayload)
                    sDebugModeLastReceived = " Status: " & status.ToString()
                Case gs_CommandName_LE_RxTest
                    ' Only the last two hex characters, the channel, are read. Length and payload
                    ' keep their defaults and are still passed to the call.
                    If rCommand.sCommandInHexStr.Length >= 2 Then
                        radioChannel = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 2, 2))
                    End If
                    ' Command value 1 with the parsed channel.
                    status = _ServiceChannel.CSR_TEDirect_USB_radiotestBle(ihandle, command_reset_radiotest, radioChannel, txLength, txPayload)
                    sDebugModeLastReceived = " Status: " & status.ToString()
                Case gs_CommandName_LE_TestEnd
                    ' Waits 150 ms, stops the test with command value 0, then reads the received
                    ' packet count into directModePacketCount. The count call's status overwrites
                    ' the stop call's status, so only the count call's result reaches the check
                    ' below.
                    System.Threading.Thread.Sleep(150)
                    status = _ServiceChannel.CSR_TEDirect_USB_radiotestBle(ihandle, command_disable_reset_radiotest, radioChannel, txLength, txPayload)
                    status = _ServiceChannel.CSR_TEDirect_USB_hqGetBleRxPktCount(ihandle, usbTimeout, directModePacketCount)
                    ' The caller gets the packet count through rCommand as a hex string.
                    rCommand.sResultStringInHex = UintToHexString(directModePacketCount)
                    sDebugModeLastReceived = " Status: " & status.ToString() & ", Packets: " & directModePacketCount.ToString()
            End Select
        End If

        sError = ""
        ' If the handle is zero, status is still 0, so both conditions hold; the handle message is
        ' chosen because it is tested first.
        If status <> 1 Or ihandle = 0 Then
            If ihandle = 0 Then
                sError = "Failed to establish connection to OUT. Handle returned 0"
            ElseIf status <> 1 Then
                sError = "Error with the returned status from the device. status <> 1"
            End If

            ' The message includes both status and handle, so the OUTException raised by
            ' SendHCICommand shows both.
            Throw New GenericException("CSR - USB: Error: Sending command failed: " & rCommand.sCommandName & vbNewLine & sError & vbNewLine & "status: " & status.ToString() & " ; ihandle: " & ihandle.ToString())
        End If

        ' Everything worked.
        Return SEND_RESULT.OK
    End Function


    ''' <summary>
    ''' Tries the saved connection string first. If that string is empty or the open returns zero,
    ''' it lists the devices and opens the first one. That device is saved only if it opens, so a
    ''' saved entry that no longer works is replaced by the next one that does. When there is no
    ''' saved string, the fallback depends on ihandle already being zero on entry, which Initialize
    ''' and SendHCICommand's Finally ensure.
    ''' </summary>
    Private Shared Sub USB_LoadParameters_TryConnect()

        Dim connection As String = USB_LoadConnection()
        ' The open calls go through the service channel, so it must be live first.
        checkServiceChannelIsActive()

        If Not String.IsNullOrEmpty(connection) Then
            ' The numeric arguments go unchanged to the service's open call; USB_QueryDevice uses
            ' the same values.
            ihandle = CSR_TEDirect_USB_openTestEngine(2, connection, 0, 1000, 2000)
        End If
        If ihandle = 0 Then
            ' Listing the devices opens and closes each one, so the device chosen here is opened a
            ' second time.
            Dim connections As List(Of String) = USB_QueryDevice()
            If connections.Count > 0 Then
                connection = connections.Item(0)
                ihandle = CSR_TEDirect_USB_openTestEngine(2, connection, 0, 1000, 2000)
                If ihandle <> 0 Then
                    USB_SaveConnectionString(connection)
                End If
            End If
        End If

    End Sub
#Region "USB Configuration File Management"
    ''' <summary>
    ''' Returns the ConnectionString stored in the XML file at gsCSRUSB_ConfigPath. If the file is
    ''' missing, it shows a modal message box and returns the string of a newly built
    ''' CSR_USB_Config, which is why the caller checks for null or empty. A file that exists but
    ''' cannot be deserialized makes Deserialize throw.
    ''' </summary>
    Public Shared Function USB_LoadConnection() As String

        ' Creating the Configuation XmlSerializer instance
        Dim configurationSerializer As New Xml.Serialization.XmlSerializer(GetType(CSR_USB_Config))
        Dim configuration As CSR_USB_Config

        ' Get connection String that was stored last in the Coonfiguration File.
        If IO.File.Exists(gsCSRUSB_ConfigPath) Then
            ' FileShare.Delete lets another handle delete the file while this reader has it open.
            Using fs As New IO.FileStream(gsCSRUSB_ConfigPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)
                configuration = CType(configurationSerializer.Deserialize(fs), CSR_USB_Config)
            End Using
        Else
            ' Blocks the calling thread until the user closes the dialog, so an unattended run
            ' waits here.
            MessageBox.Show("Config File not found: " + gsCSRUSB_ConfigPath + ". Please set the input values.", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
            configuration = New CSR_USB_Config
        End If

        Return configuration.ConnectionString

    End Function

    ''' <summary>
    ''' Replaces the config file with one that holds only the given connection string. A new
    ''' CSR_USB_Config is serialized, so no other setting from the old file is carried over.
    ''' </summary>
    Public Shared Sub USB_SaveConnectionString(ByVal connection As String)
        Dim fs As IO.FileStream
        Dim configuration As New CSR_USB_Config
        configuration.ConnectionString = connection

        Dim configurationSerializer As New Xml.Serialization.XmlSerializer(GetType(CSR_USB_Config))

        ' Delete old configuration file, if exists
        Try
            ' The old file is deleted first because OpenOrCreate does not truncate an existing
            ' file. If the delete fails, a message box reports it and the write below is still
            ' attempted.
            If IO.File.Exists(gsCSRUSB_ConfigPath) Then IO.File.Delete(gsCSRUSB_ConfigPath)
        Catch ex As Exception
            MessageBox.Show("Error deleting the USB configuration file. Please check that you have permission to edit this file: " + gsCSRUSB_ConfigPath, "Error Deleting File", MessageBoxButtons.OK)
        End Try

        fs = New IO.FileStream(gsCSRUSB_ConfigPath, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.Delete)
        configurationSerializer.Serialize(fs, configuration)
        fs.Close()
    End Sub

    ' ======================================
    ' Device Enumeration
    '   - queries system for commports and returns them as a list.
    '   - attempts to open each commport and closes any it is able to.
    ' ======================================
    Public Shared Function USB_QueryDevice() As List(Of String)
        ' Tries the six device names \\.\csr0 through \\.\csr5 in order. Each name whose open
        ' returns a nonzero handle is added to the list, and that handle is closed at once. The
        ' order means USB_LoadParameters_TryConnect picks the lowest-numbered device that works.
        ' An empty list means no name opened.
        Dim connections As New List(Of String)

        checkServiceChannelIsActive()

        For c = 0 To 5
            Dim test As String = "\\.\csr" & c.ToString()
            Dim tempHandle As Integer = CSR_TEDirect_USB_openTestEngine(2, test, 0, 1000, 2000)
            If tempHandle Then
                connections.Add(test)

                CSR_TEDirect_USB_closeTestEngine(tempHandle)
            End If
        Next

        Return connections
    End Function
#End Region

    ' ======================================
    ' SPI Transport
    ' ======================================

    ' These values are documented in 11.48 uint SPI_HQRADIOTESTBLE(uint SpiTransHandle, ushort command, uchar rfChan, uchar txPacketLength, uchar txPayload) 
    Private Const SPI_INVALID_HANDLE As Integer = -1
    ''' <summary>
    ''' Return codes of the SPI calls. Success is 1, not zero, so the checks below compare with
    ''' SPI_OK. SPI_ReturnErrorMessage turns these codes into text.
    ''' </summary>
    Private Const SPI_ERROR As Integer = 0
    Private Const SPI_OK As Integer = 1
    Private Const SPI_UNSUPPORTED_FUNCTION As Integer = 2
    ''' <summary>
    ''' Follows the same flow as the USB path but uses SPI calls, and throws unless status equals
    ''' SPI_OK and the handle is nonzero. The debug text collects every open and call status and is
    ''' appended to the exception message.
    ''' </summary>
    Private Shared Function sendHciCommand_SPI(ByRef rCommand As cOutCommands) As SEND_RESULT
        Dim status As Integer = 0
        Dim command_disable_reset_radiotest As UShort = 0
        Dim command_reset_radiotest As UShort = 1
        Dim command_enable_radiotest As UShort = 2
        Dim radioChannel As Byte = 1
        Dim txLength As Byte = 37
        Dim txPayload As Byte = 0
        Dim usbTimeout As Integer = 1000
        Dim directModePacketCount As UShort = 1
        Dim sError As String

        ' Cleared here because the connect step and each call below add to it.
        sDebugModeLastReceived = ""
        Select Case rCommand.sCommandName
            Case gs_CommandName_Classic_Reset
            Case gs_CommandName_LE_Reset
            Case gs_CommandName_LE_TxTest
            Case gs_CommandName_LE_RxTest
            Case gs_CommandName_LE_TestEnd
            Case Else
                Throw New GenericException("CSR - SPI: Error: Command not supported: " & rCommand.sCommandName & vbNewLine)
        End Select

        ' Its return value is not used; success is judged by ihandle.
        SPI_LoadParameters_TryConnect()

        ' ======================================
        ' Some devices only have ONE test mode
        '   DirectTest or LEDirectTest
        ' determine the command type.
        ' ======================================
        If ihandle Then
            Select Case rCommand.sCommandName
                Case gs_CommandName_Classic_Reset
                    ' Both reset commands set status to 1, which equals SPI_OK, so they pass once
                    ' a handle is open, without any device call.
                    status = command_reset_radiotest
                Case gs_CommandName_LE_Reset
                    status = command_reset_radiotest
                Case gs_CommandName_LE_TxTest
                    If rCommand.sCommandInHexStr.Length >= 6 Then
                        ' Same layout as the USB path: the last three two-character pairs give
                        ' channel, length and payload.
                        radioChannel = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 6, 2))
                        txLength = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 4, 2))
                        txPayload = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 2, 2))
                    End If
                    ' Command value 2 with the parsed or default values.
                    status = CSR_TEDirect_SPI_radiotestBle(ihandle, _
                                                            command_enable_radiotest, _
                                                            radioChannel, _
                                                            txLength, _
                                                            txPayload)
                    sDebugModeLastReceived &= vbNewLine & "Status: " & status.ToString() & ": " & SPI_ReturnErrorMessage(status)

                Case gs_CommandName_LE_RxTest
                    If rCommand.sCommandInHexStr.Length >= 2 Then
                        radioChannel = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 2, 2))
                    End If

                    ' Command value 1 with only the channel. Length and payload are sent as 0
                    ' here, while the USB path sends its defaults.
                    status = CSR_TEDirect_SPI_radiotestBle(ihandle, _
                                                            command_reset_radiotest, _
                                                            radioChannel, _
                                                            0, _
                                                            0)
                    sDebugModeLastReceived &= vbNewLine & "Status: " & status.ToString() & ": " & SPI_ReturnErrorMessage(status)

                Case gs_CommandName_LE_TestEnd
                    System.Threading.Thread.Sleep(150)
                    ' Stops the test with command value 0 and all radio parameters 0, with a 150
                    ' ms wait before and after.
                    status = CSR_TEDirect_SPI_radiotestBle(ihandle, _
                                                    command_disable_reset_radiotest, _
                                                    0, _
                                                    0, _
                                                    0)

                    System.Threading.Thread.Sleep(150)
                    ' After a successful stop the status checked below is that of the count, so a
                    ' count that cannot be read fails the command.
                    If status = SPI_OK Then status = CSR_TEDirect_SPI_hqGetBleRxPktCount(ihandle, usbTimeout, directModePacketCount)
                    ' Written whether or not the calls succeeded. If the stop fails, the count
                    ' call is skipped and the starting value 1 is turned into the hex result.
                    rCommand.sResultStringInHex = UintToHexString(directModePacketCount)
                    sDebugModeLastReceived &= vbNewLine & "Status: " & status.ToString() & ", Packets: " & directModePacketCount.ToString() & ": " & SPI_ReturnErrorMessage(status)

            End Select
        End If

        sError = ""
        ' Unlike the USB path, status is tested first. With a zero handle status is still 0, so
        ' the status message is the one reported.
        If status <> SPI_OK Or ihandle = 0 Then
            If status <> SPI_OK Then
                sError = "Error with the returned status from the device. status <> 1"
            ElseIf ihandle = 0 Then
                sError = "Failed to establish connection to OUT. Handle returned 0"
            End If

            ' The debug text that follows the error includes the handle values returned by the
            ' open calls.
            Throw New GenericException("CSR - SPI: Error: Sending command failed: " & rCommand.sCommandName & vbNewLine & sError & vbNewLine & sDebugModeLastReceived)
        End If

        ' Everything worked.
        Return SEND_RESULT.OK
    End Function

    ''' <summary>
    ''' Same order as the USB connect step. It tries the saved transport string first, then the
    ''' first transport from SPI_QueryDevice, and saves that transport only if the open returns
    ''' nonzero. Each open adds its handle value to sDebugModeLastReceived.
    ''' </summary>
    Private Shared Function SPI_LoadParameters_TryConnect() As Boolean

        Dim connection As String = SPI_LoadConnection()
        checkServiceChannelIsActive()

        If Not String.IsNullOrEmpty(connection) Then
            ihandle = CSR_TEDirect_SPI_openTestEngineSpiTrans(connection, 0)
            sDebugModeLastReceived &= vbNewLine & "Open Handle: " & ihandle.ToString()

        End If
        If ihandle = 0 Then
            Dim port As String() = {}
            Dim trans As String() = {}
            ' Only the transport list is used below; the port list is filled but not read.
            SPI_QueryDevice(port, trans)
            If trans.Length > 0 Then
                connection = trans(0)
                If Not String.IsNullOrEmpty(connection) Then
                    ihandle = CSR_TEDirect_SPI_openTestEngineSpiTrans(connection, 0)
                    sDebugModeLastReceived &= vbNewLine & "Open2 Handle: " & ihandle.ToString()
                    If ihandle <> 0 Then
                        SPI_SaveConnectionString(connection)
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Works like USB_LoadConnection but reads a CSR_SPI_Config from gsCSRSPI_ConfigPath. A missing
    ''' file shows the same blocking message box and returns the string of a default object.
    ''' </summary>
    Public Shared Function SPI_LoadConnection() As String

        ' Creating the Configuation XmlSerializer instance
        Dim configurationSerializer As New Xml.Serialization.XmlSerializer(GetType(CSR_SPI_Config))
        Dim configuration As CSR_SPI_Config

        ' Get connection String that was stored last in the Coonfiguration File.
        If IO.File.Exists(gsCSRSPI_ConfigPath) Then
            Using fs As New IO.FileStream(gsCSRSPI_ConfigPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)
                configuration = CType(configurationSerializer.Deserialize(fs), CSR_SPI_Config)
            End Using
        Else
            MessageBox.Show("Config File not found: " + gsCSRSPI_ConfigPath + ". Please set the input values.", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
            configuration = New CSR_SPI_Config
        End If

        Return configuration.ConnectionString

    End Function

    ''' <summary>
    ''' Rebuilds the channel when IsAlive returns False, or when the IsAlive call itself throws.
    ''' That second case covers a channel that is still Nothing before the first Initialize, and one
    ''' that has faulted. If Initialize fails in turn, the error is wrapped in GenericException, so
    ''' when it is reached through SendHCICommand it surfaces as OUTException.
    ''' </summary>
    Private Shared Sub checkServiceChannelIsActive()
        Try
            If Not _ServiceChannel.IsAlive Then
                Initialize()
            End If
        Catch ex As Exception
            Try
                Initialize()
            Catch ex2 As Exception
                Throw New GenericException("CSR: Error: Failed to establish connection to the automation service: " & ex2.Message & vbNewLine)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Text for the four SPI codes, used only in the debug text. Any other value returns the
    ''' fallback text.
    ''' </summary>
    Public Shared Function SPI_ReturnErrorMessage(ByVal errorCode As Integer) As String
        Select Case errorCode
            Case SPI_OK
                Return "Success"
            Case SPI_ERROR
                Return "Function Error"
            Case SPI_INVALID_HANDLE
                Return "Invalid Handle Id"
            Case SPI_UNSUPPORTED_FUNCTION
                Return "Function Not Supported"
            Case Else
                Return "Error code unspecified"
        End Select
    End Function

    ''' <summary>
    ''' Asks the service for the SPI ports and transports, each returned as one comma-separated
    ''' string, and splits them into the ByRef arrays with empty entries removed; for example "a,,b"
    ''' gives two elements. The status and count returned are not read, so callers go by the array
    ''' lengths alone.
    ''' </summary>
    Public Shared Sub SPI_QueryDevice(ByRef ports As String(), ByRef trans As String())
        Dim count As UShort
        Dim sPorts As String = ""
        Dim status As Integer
        Dim sTrans As String = ""
        checkServiceChannelIsActive()
        status = CSR_TEDirect_SPI_teGetAvailableSpiPorts(maxLen, sPorts, sTrans, count)

        ports = sPorts.Split({","}, StringSplitOptions.RemoveEmptyEntries)
        trans = sTrans.Split({","}, StringSplitOptions.RemoveEmptyEntries)


        Return
    End Sub

#Region "SPI Configuration File Management"

    ''' <summary>
    ''' Same delete-then-write steps as USB_SaveConnectionString, serializing a new CSR_SPI_Config
    ''' that holds only the connection string.
    ''' </summary>
    Public Shared Sub SPI_SaveConnectionString(ByVal connection As String)
        Dim fs As IO.FileStream
        Dim configuration As New CSR_SPI_Config
        Dim CSRSPI_transxml_path As String = gsCSRSPI_ConfigPath : configuration.ConnectionString = connection

        Dim configurationSerializer As New Xml.Serialization.XmlSerializer(GetType(CSR_SPI_Config))

        ' Delete old configuration file, if exists
        Try
            If IO.File.Exists(CSRSPI_transxml_path) Then IO.File.Delete(CSRSPI_transxml_path)
        Catch ex As Exception
            MessageBox.Show("Error deleting the SPI configuration file. Please check that you have permission to edit this file: " + CSRSPI_transxml_path, "Error Deleting File", MessageBoxButtons.OK)
        End Try

        fs = New IO.FileStream(CSRSPI_transxml_path, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.Delete)
        configurationSerializer.Serialize(fs, configuration)
        fs.Close()
    End Sub

#End Region

    ' ======================================
    ' UE Transport
    ' ======================================
#Region "UEnergy"
    ''' <summary>
    ''' Handle for the uEnergy path, filled in ByRef by uetOpen; IntPtr.Zero means nothing is open.
    ''' SendHCICommand's Finally sets it to zero, but Initialize does not.
    ''' </summary>
    Private Shared ihandle_uE As IntPtr
    ''' <summary>
    ''' uEnergy return codes. Success is 0 and errors are negative, the reverse of the SPI codes.
    ''' The checks below accept only UET_OK, so UET_WARNING (1) counts as a failure.
    ''' </summary>
    Private Const UET_WARNING As Integer = 1
    Private Const UET_OK As Integer = 0
    Private Const UET_ERR_GENERAL As Integer = -1
    Private Const UET_ERR_UNSUPPORTED_FUNCTION As Integer = -2
    Private Const UET_ERR_INVALID_HANDLE As Integer = -3
    Private Const UET_ERR_NO_MEM As Integer = -4
    Private Const UET_ERR_TEST_FAILED As Integer = -5
    Private Const UET_ERR_SEQUENCE As Integer = -6
    Private Const UET_ERR_PARAM_INVALID As Integer = -10
    Private Const UET_ERR_PARAM_TOO_SMALL As Integer = -11
    Private Const UET_ERR_DUT_CONN As Integer = -20
    Private Const UET_ERR_DUT_UNSUPPORTED As Integer = -21
    Private Const UET_ERR_DUT_FAILED_TO_STOP As Integer = -22
    Private Const UET_ERR_DUT_WRITE As Integer = -23
    Private Const UET_ERR_DUT_READ As Integer = -24
    Private Const UET_ERR_DUT_FAILED_TO_START As Integer = -25
    Private Const UET_ERR_FW_CMD_UNSPEC As Integer = -30
    Private Const UET_ERR_FW_CMD As Integer = -31
    Private Const UET_ERR_FW_INIT As Integer = -32
    Private Const UET_ERR_FW_TIMEOUT As Integer = -33
    Private Const UET_ERR_FW_XBV As Integer = -34
    Private Const UET_ERR_CS_CACHE_GENERAL As Integer = -40
    Private Const UET_ERR_CS_CACHE_NOT_INIT As Integer = -41
    Private Const UET_ERR_CS_VERSION As Integer = -42
    ''' <summary>
    ''' Same flow as the other paths, except that the connect step also returns the config and may
    ''' load firmware, and the radio calls are start, results and stop. status starts at -99, a
    ''' value that matches no constant, and only the calls below can set it to UET_OK.
    ''' </summary>
    Private Shared Function sendHciCommand_UE(ByRef rCommand As cOutCommands) As SEND_RESULT
        Dim status As Integer = -99

        Dim radioChannel As Byte = 1
        Dim txLength As Byte = 37
        Dim txPayload As Byte = 0
        Dim usbTimeout As Integer = 1000
        Dim directModePacketCount As UShort = 1
        Dim sError As String

        sDebugModeLastReceived = ""

        Select Case rCommand.sCommandName
            Case gs_CommandName_Classic_Reset
            Case gs_CommandName_LE_Reset
            Case gs_CommandName_LE_TxTest
            Case gs_CommandName_LE_RxTest
            Case gs_CommandName_LE_TestEnd
            Case Else
                Throw New GenericException("CSR - uEnergy: Error: Command not supported: " & rCommand.sCommandName & vbNewLine)
        End Select

        checkServiceChannelIsActive()

        Dim setup As CSR_uEnergy_Config
        ' setup is not read after this; the call is made for what it does to ihandle_uE and for
        ' the firmware load.
        setup = UE_LoadParameters_TryConnect()

        ' ======================================
        ' Some devices only have ONE test mode
        '   DirectTest or LEDirectTest
        ' determine the command type.
        ' ======================================
        If ihandle_uE <> IntPtr.Zero Then
            Select Case rCommand.sCommandName
                Case gs_CommandName_Classic_Reset
                    ' The reset commands need only the open handle and the optional firmware load;
                    ' no radio call is made.
                    status = UET_OK
                Case gs_CommandName_LE_Reset
                    status = UET_OK
                Case gs_CommandName_LE_TxTest
                    ' Same three-pair layout as the other paths: channel, length, payload.
                    If rCommand.sCommandInHexStr.Length >= 6 Then
                        radioChannel = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 6, 2))
                        txLength = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 4, 2))
                        txPayload = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 2, 2))
                    End If
                    ' The last argument is passed as numPackets with the value 10000.
                    status = CSR_TEDirect_uEnergy_uetRadTxStart(ihandle_uE, radioChannel, _
                                                                txLength, _
                                                                txPayload, _
                                                                10000)
                    sDebugModeLastReceived &= vbNewLine & "TX Start: " & status.ToString() & ": " & UE_ReturnErrorMessage(status)
                Case gs_CommandName_LE_RxTest
                    If rCommand.sCommandInHexStr.Length >= 2 Then
                        radioChannel = HexStringToByte(rCommand.sCommandInHexStr.Substring(rCommand.sCommandInHexStr.Length - 2, 2))
                    End If

                    ' Starting the receiver takes only the channel.
                    status = CSR_TEDirect_uEnergy_uetRadRxStart(ihandle_uE, _
                                                            radioChannel)
                    sDebugModeLastReceived &= vbNewLine & "Rx Start: " & status.ToString() & ": " & UE_ReturnErrorMessage(status)

                Case gs_CommandName_LE_TestEnd
                    ' The results call's RSSI average and reserved outputs are not used afterwards.
                    Dim rssiAverage As Short = 1
                    Dim reserved As UShort = 1


                    ' After a 150 ms wait, the packet count is read while the receiver is still
                    ' running, and the radio is stopped afterwards.
                    System.Threading.Thread.Sleep(150)
                    status = CSR_TEDirect_uEnergy_uetRadRxGetResults(ihandle_uE, _
                                                    directModePacketCount, _
                                                    rssiAverage, _
                                                    reserved)
                    ' Results are read before the stop call. The test is stopped either way, and
                    ' the status checked below is the first failure of the two calls.
                    Dim stopStatus As Integer = CSR_TEDirect_uEnergy_uetRadStop(ihandle_uE)
                    If status = UET_OK Then status = stopStatus
                    ' For example, if the results call returns -24 and the stop returns 0, status
                    ' stays -24 and the command fails, but the count is still written to the
                    ' result.
                    rCommand.sResultStringInHex = UintToHexString(directModePacketCount)
                    sDebugModeLastReceived &= vbNewLine & "Test End: " & status.ToString() & ", Packets: " & directModePacketCount.ToString() & ": " & UE_ReturnErrorMessage(status)


            End Select
        End If

        sError = ""
        ' The handle is tested first, as in the USB path. The message gives 0 as the success value
        ' to match UET_OK.
        If status <> UET_OK Or ihandle_uE = IntPtr.Zero Then
            If ihandle_uE = IntPtr.Zero Then
                sError = "Failed to establish connection to OUT. Handle returned 0"
            ElseIf status <> UET_OK Then
                sError = "Error with the returned status from the device. status <> 0"
            End If

            Throw New GenericException("CSR - uEnergy: Error: Sending command failed: " & rCommand.sCommandName & vbNewLine & sError & vbNewLine & sDebugModeLastReceived)
        End If

        ' Everything worked.
        Return SEND_RESULT.OK
    End Function

    ''' <summary>
    ''' Unlike the USB and SPI savers, this keeps all four settings. When
    ''' UE_LoadParameters_TryConnect saves a newly found transport, the key file, firmware path and
    ''' cache value it loaded are kept. The old file is deleted and then rewritten in the same way
    ''' as the other savers.
    ''' </summary>
    Public Shared Sub UE_SaveConnectionString(ByVal connection As String, ByVal csKeyFile As String, ByVal xbvFirmwareFile As String, ByVal csCache As Integer)
        Dim fs As IO.FileStream
        Dim configuration As New CSR_uEnergy_Config
        configuration.ConnectionString = connection
        configuration.CsKeyFile = csKeyFile
        configuration.xbvFirmwareFile = xbvFirmwareFile
        configuration.csCache = csCache

        Dim configurationSerializer As New Xml.Serialization.XmlSerializer(GetType(CSR_uEnergy_Config))

        ' Delete old configuration file, if exists
        Try
            If IO.File.Exists(gsCSRUE_ConfigPath) Then IO.File.Delete(gsCSRUE_ConfigPath)
        Catch ex As Exception
            MessageBox.Show("Error deleting the uEnergy configuration file. Please check that you have permission to edit this file: " + gsCSRUE_ConfigPath, "Error Deleting File", MessageBoxButtons.OK)
        End Try

        fs = New IO.FileStream(gsCSRUE_ConfigPath, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.Delete)
        configurationSerializer.Serialize(fs, configuration)
        fs.Close()
    End Sub

#Region "UEnergy Configuration File Management"
    ''' <summary>
    ''' Returns the whole CSR_uEnergy_Config, because the open and firmware steps need the key file,
    ''' firmware path and cache value as well as the connection string. A missing file is handled as
    ''' in the other loaders: a blocking message box, then a default object.
    ''' </summary>
    Public Shared Function UE_LoadConnection() As CSR_uEnergy_Config

        ' Creating the Configuation XmlSerializer instance
        Dim configurationSerializer As New Xml.Serialization.XmlSerializer(GetType(CSR_uEnergy_Config))
        Dim configuration As CSR_uEnergy_Config
        Dim CSRUE_transxml_path As String


        CSRUE_transxml_path = gsCSRUE_ConfigPath

        ' Get connection String that was stored last in the Coonfiguration File.
        If IO.File.Exists(CSRUE_transxml_path) Then
            Using fs As New IO.FileStream(CSRUE_transxml_path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)
                configuration = CType(configurationSerializer.Deserialize(fs), CSR_uEnergy_Config)
            End Using
        Else
            MessageBox.Show("Config File not found: " + CSRUE_transxml_path + ". Please set the input values.", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
            configuration = New CSR_uEnergy_Config
        End If

        Return configuration

    End Function

    ''' <summary>
    ''' Opens a uEnergy handle with the saved connection string and key file. If that leaves no
    ''' handle, it falls back to the first transport from UE_QueryDevice and saves the config when
    ''' that transport opens. With an open handle, it loads the firmware file when one is set and
    ''' exists on disk. All statuses are only added to the debug text; success is judged by
    ''' ihandle_uE alone, so a failed firmware load does not stop the command at this point.
    ''' </summary>
    Private Shared Function UE_LoadParameters_TryConnect() As CSR_uEnergy_Config

        Dim setup As CSR_uEnergy_Config = UE_LoadConnection()

        Dim status As Integer = UET_ERR_GENERAL

        checkServiceChannelIsActive()

        If Not String.IsNullOrEmpty(setup.ConnectionString) Then
            ' The handle comes back through the ByRef argument, and the code below tests that
            ' handle rather than status.
            status = CSR_TEDirect_uEnergy_uetOpen(setup.ConnectionString, setup.CsKeyFile, ihandle_uE)

            sDebugModeLastReceived &= vbNewLine & "Open: " & status.ToString() & ": " & UE_ReturnErrorMessage(status)

        End If
        ' This test depends on ihandle_uE being zero on entry, which SendHCICommand's Finally from
        ' the previous command ensures.
        If ihandle_uE = IntPtr.Zero Then
            Dim port As String() = {}
            Dim trans As String() = {}
            UE_QueryDevice(port, trans)
            If trans.Length > 0 Then
                setup.ConnectionString = trans(0)
                If Not String.IsNullOrEmpty(setup.ConnectionString) Then
                    status = CSR_TEDirect_uEnergy_uetOpen(setup.ConnectionString, setup.CsKeyFile, ihandle_uE)

                    sDebugModeLastReceived &= "Open2: " & status.ToString() & ": " & UE_ReturnErrorMessage(status)
                    If ihandle_uE <> IntPtr.Zero Then
                        UE_SaveConnectionString(setup.ConnectionString, setup.CsKeyFile, setup.xbvFirmwareFile, setup.csCache)
                    End If
                End If
            End If
        End If

        If ihandle_uE <> IntPtr.Zero Then
            ' Or evaluates both sides. File.Exists returns False for a null or empty path, so the
            ' check still holds when no firmware file is configured.
            If String.IsNullOrEmpty(setup.xbvFirmwareFile) Or Not IO.File.Exists(setup.xbvFirmwareFile) Then
                sDebugModeLastReceived &= vbNewLine & "Load Firmware: Skipped"
            Else
                ' The Integer cache setting from the config is passed to the Byte parameter
                ' useCsCache.
                status = CSR_TEDirect_uEnergy_uetLoadPtFirmware(ihandle_uE, setup.xbvFirmwareFile, setup.csCache)
                sDebugModeLastReceived &= vbNewLine & "Load Firmware: " & setup.xbvFirmwareFile & ": " & status.ToString() & ": " & UE_ReturnErrorMessage(status)

            End If
        End If


        Return setup
    End Function

    ''' <summary>
    ''' Text for each UET_ error constant and UET_OK. UET_WARNING and any other value, including the
    ''' starting -99, return the fallback text.
    ''' </summary>
    Public Shared Function UE_ReturnErrorMessage(ByVal errorCode As Integer) As String
        Select Case errorCode
            Case UET_OK
                Return "Success"
            Case UET_ERR_GENERAL
                Return "General Error"
            Case UET_ERR_UNSUPPORTED_FUNCTION
                Return "Unsupported Function"
            Case UET_ERR_INVALID_HANDLE
                Return "Invalid Device Handle"
            Case UET_ERR_NO_MEM
                Return "Out of Memory"
            Case UET_ERR_TEST_FAILED
                Return "Test Function Failed"
            Case UET_ERR_SEQUENCE
                Return "Sequence of API Calls is Incorrect"
            Case UET_ERR_PARAM_INVALID
                Return "Invalid Parameter Passed"
            Case UET_ERR_PARAM_TOO_SMALL
                Return "Buffer Array Too Small"
            Case UET_ERR_DUT_CONN
                Return "Device Conenction Error"
            Case UET_ERR_DUT_UNSUPPORTED
                Return "Connected Device is Not Supported"
            Case UET_ERR_DUT_FAILED_TO_STOP
                Return "Device Failed to Stop"
            Case UET_ERR_DUT_WRITE
                Return "Write to Device Failed"
            Case UET_ERR_DUT_READ
                Return "Read from Device Failed"
            Case UET_ERR_DUT_FAILED_TO_START
                Return "Device Failed to Start"
            Case UET_ERR_FW_CMD_UNSPEC
                Return "Unspecified Error for Firmware Command"
            Case UET_ERR_FW_CMD
                Return "Firmware Command Failed"
            Case UET_ERR_FW_INIT
                Return "Firmware Failed to Initialize"
            Case UET_ERR_FW_TIMEOUT
                Return "Timeout Waiting for Firmware"
            Case UET_ERR_FW_XBV
                Return "Firmware XBV File Error"
            Case UET_ERR_CS_CACHE_GENERAL
                Return "CS Cache General Error"
            Case UET_ERR_CS_CACHE_NOT_INIT
                Return "CS Cache is Not Initialized"
            Case UET_ERR_CS_VERSION
                Return "CS Version Error or Incompatibility"
            Case Else
                Return "Error code unspecified"
        End Select
    End Function
#End Region


    ''' <summary>
    ''' Same as SPI_QueryDevice but lists uEnergy transports. The status and count are likewise not
    ''' read.
    ''' </summary>
    Public Shared Sub UE_QueryDevice(ByRef ports As String(), ByRef trans As String())
        Dim count As UShort
        Dim sPorts As String = ""
        Dim status As Integer
        Dim sTrans As String = ""
        checkServiceChannelIsActive()
        status = CSR_TEDirect_uEnergy_uetGetTransports(maxLen, sPorts, sTrans, count)

        ports = sPorts.Split({","}, StringSplitOptions.RemoveEmptyEntries)
        trans = sTrans.Split({","}, StringSplitOptions.RemoveEmptyEntries)


        Return
    End Sub

#End Region


    ' ======================================
    ' Close
    ' ======================================

    Private Shared Sub closeCommandConnection_USB()
        _ServiceChannel.CSR_TEDirect_USB_closeTestEngine(ihandle)
    End Sub

    ''' <summary>
    ''' This function and each CSR_TEDirect_ function after it pass their arguments unchanged to the
    ''' operation of the same name on _ServiceChannel and return its result. They throw if the
    ''' channel is Nothing or faulted, which is why callers run checkServiceChannelIsActive first.
    ''' </summary>
    Public Shared Function CSR_TEDirect_USB_openTestEngine(ByVal transport As Integer, ByVal transportDevice As String, ByVal dataRate As UInt32, ByVal retryTimeOut As Integer, ByVal usbTimeOut As Integer) As UInt32
        Return _ServiceChannel.CSR_TEDirect_USB_openTestEngine(transport, transportDevice, dataRate, retryTimeOut, usbTimeOut)
    End Function


    Public Shared Function CSR_TEDirect_USB_radiotestBle(ByVal handle As UInt32, ByVal command As UShort, ByVal channel As Byte, ByVal txLength As Byte, ByVal txPayload As Byte) As Integer
        Return _ServiceChannel.CSR_TEDirect_USB_radiotestBle(handle, command, channel, txLength, txPayload)
    End Function


    Public Shared Function CSR_TEDirect_USB_hqGetBleRxPktCount(ByVal handle As UInt32, ByVal timeout As Integer, ByRef pktCount As UShort) As Integer
        Return _ServiceChannel.CSR_TEDirect_USB_hqGetBleRxPktCount(handle, timeout, pktCount)
    End Function


    Public Shared Function CSR_TEDirect_USB_closeTestEngine(ByVal handle As UInt32) As Integer
        Return _ServiceChannel.CSR_TEDirect_USB_closeTestEngine(handle)
    End Function

    Public Shared Function CSR_TEDirect_SPI_teGetAvailableSpiPorts(ByRef maxLen As UShort, ByRef ports As String, ByRef trans As String, ByRef count As UShort) As Integer
        Return _ServiceChannel.CSR_TEDirect_SPI_teGetAvailableSpiPorts(maxLen, ports, trans, count)
    End Function

    Public Shared Function CSR_TEDirect_SPI_openTestEngineSpiTrans(ByVal trans As String, ByVal multi As Integer) As UInt32
        Return _ServiceChannel.CSR_TEDirect_SPI_openTestEngineSpiTrans(trans, multi)
    End Function

    Public Shared Function CSR_TEDirect_SPI_radiotestBle(ByVal handle As UInt32, ByVal command As UShort, ByVal channel As Byte, ByVal txLength As Byte, ByVal txPayload As Byte) As Integer
        Return _ServiceChannel.CSR_TEDirect_SPI_radiotestBle(handle, command, channel, txLength, txPayload)
    End Function

    Public Shared Function CSR_TEDirect_SPI_hqGetBleRxPktCount(ByVal handle As UInt32, ByVal timeout As Integer, ByRef pktCount As UShort) As Integer
        Return _ServiceChannel.CSR_TEDirect_SPI_hqGetBleRxPktCount(handle, timeout, pktCount)
    End Function


    Public Shared Function CSR_TEDirect_SPI_closeTestEngine(ByVal handle As UInt32) As Integer
        Return _ServiceChannel.CSR_TEDirect_SPI_closeTestEngine(handle)
    End Function


    Public Shared Function CSR_TEDirect_uEnergy_uetGetTransports(ByRef maxLen As UShort, ByRef ports As String, ByRef trans As String, ByRef count As UShort) As Integer
        Return _ServiceChannel.CSR_TEDirect_uEnergy_uetGetTransports(maxLen, ports, trans, count)
    End Function


    ''' <summary>
    ''' handle is ByRef, so the handle returned by the service lands in the caller's variable, here
    ''' ihandle_uE.
    ''' </summary>
    Public Shared Function CSR_TEDirect_uEnergy_uetOpen(ByVal connOpts As String, ByVal csKeyFile As String, ByRef handle As IntPtr) As Integer
        Return _ServiceChannel.CSR_TEDirect_uEnergy_uetOpen(connOpts, csKeyFile, handle)
    End Function


    Public Shared Function CSR_TEDirect_uEnergy_uetLoadPtFirmware(ByVal handle As IntPtr, ByVal filePath As String, ByVal useCsCache As Byte) As Integer
        Return _ServiceChannel.CSR_TEDirect_uEnergy_uetLoadPtFirmware(handle, filePath, useCsCache)
    End Function


    Public Shared Function CSR_TEDirect_uEnergy_uetGetPtFwCsVersion(ByVal handle As IntPtr, ByVal filePath As String, ByRef csVersion As UInt16) As Integer
        Return _ServiceChannel.CSR_TEDirect_uEnergy_uetGetPtFwCsVersion(handle, filePath, csVersion)
    End Function


    Public Shared Function CSR_TEDirect_uEnergy_uetRadTxStart(ByVal handle As IntPtr, ByVal channel As Byte, ByVal txLength As Byte, ByVal payload As Byte, ByVal numPackets As UInt16) As Integer
        Return _ServiceChannel.CSR_TEDirect_uEnergy_uetRadTxStart(handle, channel, txLength, payload, numPackets)
    End Function

    Public Shared Function CSR_TEDirect_uEnergy_uetRadRxStart(ByVal handle As IntPtr, ByVal channel As Byte) As Integer
        Return _ServiceChannel.CSR_TEDirect_uEnergy_uetRadRxStart(handle, channel)
    End Function

    ''' <summary>
    ''' numPackets, rssiAverage and reserved are ByRef outputs filled in by the service call.
    ''' </summary>
    Public Shared Function CSR_TEDirect_uEnergy_uetRadRxGetResults(ByVal handle As IntPtr, ByRef numPackets As UInt16, ByRef rssiAverage As Int16, ByRef reserved As Int32) As Integer
        Return _ServiceChannel.CSR_TEDirect_uEnergy_uetRadRxGetResults(handle, numPackets, rssiAverage, reserved)
    End Function


    Public Shared Function CSR_TEDirect_uEnergy_uetRadStop(ByVal handle As IntPtr) As Integer
        Return _ServiceChannel.CSR_TEDirect_uEnergy_uetRadStop(handle)
    End Function


    ''' <summary>
    ''' Called from SendHCICommand's Finally for the uEnergy path, after which the handle field is
    ''' set to IntPtr.Zero.
    ''' </summary>
    Public Shared Function CSR_TEDirect_uEnergy_uetClose(ByVal handle As IntPtr) As Integer
        Return _ServiceChannel.CSR_TEDirect_uEnergy_uetClose(handle)
    End Function

End Class
