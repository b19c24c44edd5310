Option Strict On

Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Imports System.Xml.Serialization


''' <summary>
''' This class contains all necessary parameters to make configuration at OUT. Some parameters are in test case parameters,
''' but all of them will put the OUT into a proper status before running real testing.
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class edr_out_parameters
    ''' <summary>
    ''' Shared by every instance. Each Sent_EMMI call opens and closes this one port, so EMMI calls
    ''' must not run at the same time.
    ''' </summary>
    <NonSerialized()> Public Shared m_CommPort As New Rs232 '常州项目定制
    <NonSerialized()> Public Shared m_USBPort As New USB '常州项目定制
    ''' <summary>
    ''' If the FS toke is configured? You should not send the FS token twice as CSR chip-set may not put back available.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared BTCLIPortOpen As Boolean = False
    Public Shared ADBPortOpen As Boolean = False

    Public Shared openOutputStreamReader As StreamReader
    Public Shared openInputStreamWriter As StreamWriter

    ' The default Master BD_ADDR that OUT will paged
    Public MasterBdAddress As Byte()
    ' Defines the additional pathloss if using connectionless testing
    Public OutAdditionalPathLoss As Double
    ' Octet string containing the OUT’s BD_ADDR
    Public OutBdAddress As Byte()
    ' Identifier that is transmitted to the RFTS in the Inquiry Response event during Page scan
    Public OutSampleNo As String
    ' Manufacturer provided information string list that is transmitted to the RFTS in the Inquiry Response event during Page scan
    Public OutComment As String
    ' Frequency of the image that is exactly 1 MHz higher in frequency than the applicable RF Channel
    Public OutFxImage As Double
    ' Hardware version
    Public OutHWVersion As String
    ' Manufacturer contained in the devices manufacturer name string characteristic
    Public OutManufacturer As String
    ' Model contained in the devices model number string characteristic
    Public OutModel As String
    ' High data rate 1
    Public OutHT As String
    ' High data version information
    Public OutHV As String
    ' Low data rate 1
    Public OutLT As String
    ' Low data rate version information
    Public OutLV As String
    ' Normal data rate 1
    Public OutNT As String
    ' Normal data rate version information
    Public OutNV As String
    ' Instructs the OUT whether to perform an inquiry before connecting
    Public OutPerformInquiryFirst As Boolean
    ' Instructs the OUT that it is Power Class 1
    Public OutPowerClassOne As Boolean = False
    ' Instructs the OUT that it is Power Class 2
    Public OutPowerClassTwo As Boolean = False
    ' Instructs the OUT that it is Power Class 3
    Public OutPowerClassThree As Boolean = False
    ' Instructs the OUT that it is Low Energy Power Class 1
    Public OutPowerClassLE_One As Boolean = False
    ' Instructs the OUT that it is Low Energy Power Class 1.5
    Public OutPowerClassLE_OneFive As Boolean = False
    ' Instructs the OUT that it is Low Energy Power Class 2
    Public OutPowerClassLE_Two As Boolean = False
    ' Instructs the OUT that it is Low Energy Power Class 3
    Public OutPowerClassLE_Three As Boolean = False
    'For Out should return power class .Need to send individuall if out is (1.Packspeed 2.cambridge silicon)
    '1- Classic -1,2,3
    '2- LE -1,1.5,2,3
    Public OutPowerClass As Integer = 2
    ' The length of time (in milliseconds) to wait before sending the next power control response
    Public OutPowerControlDelay As Double
    ' Instructs the OUT whether to respond to the first connection with a Connection Response or not
    Public OutSendHostConnectionReq As Boolean
    ' Indicates the OUT supports power control
    Public OutSupportsPowerControl As Boolean
    ' Indicates the OUT supports enhanced power control
    Public OutSupportsEnhancedPowerControl As Boolean
    Public OutSWVersion As String
    ' As testing components have different requirements about what delay time is needed to wait for OUT becomes ready in test mode.
    Public OutTestModeDelay As Long
    ' The proportion of power that is radiated by an unmodulated carrier in a Π/4-DQPSK transmission
    Public OutUnModulatedPart As Single
    Public OutUnModulatedPart_LE As Single
    ' Absolute maximum packet payload length transmitted by the OUT
    Public OutMaxPayloadLengthTX_LE As Integer
    ' Absolute maximum packet payload length received by the OUT
    Public OutMaxPayloadLengthRX_LE As Integer
    ' This value is used to define the absolute maximum packet size transmitted by the IUT in us according to CTRI return value.
    ' This value is also used in TSPX_Time_Max_LE when calculating the maximum packet pay load length transmitted by the IUT in the direct test mode for 1Mbit/s PHY.
    Public TSPX_Octets_Max_TX_LE As Integer
    ' This value is used to define the absolute maximum packet time transmitted by the IUT in us according to CTRI return value.
    ' This value is also used in TSPX_Octets_Max_LE when calculating the maximum packet pay load length transmitted by the IUT in the direct test mode for 1Mbit/s PHY.
    Public TSPX_Time_Max_TX_LE As Integer

    ' This value is used to define the absolute maximum packet size transmitted by the PTU in us according to CTRI return value.
    ' This value is also used in TSPX_Time_Max_LE when calculating the maximum packet pay load length transmitted by the PTU in the direct test mode for 1Mbit/s PHY.
    Public TSPX_Octets_Max_RX_LE As Integer
    ' This value is used to define the absolute maximum packet time transmitted by the PTU in us according to CTRI return value.
    ' This value is also used in TSPX_Octets_Max_LE when calculating the maximum packet pay load length transmitted by the PTU in the direct test mode for 1Mbit/s PHY.
    Public TSPX_Time_Max_RX_LE As Integer

    'Optional parameters
    Public OutMaxPayloadLengthTX_LE_2M As Integer
    Public OutMaxPayloadLengthRX_LE_2M As Integer
    Public OutMaxPayloadLengthTX_LE_LRS2 As Integer
    Public OutMaxPayloadLengthRX_LE_LRS2 As Integer
    Public OutMaxPayloadLengthTX_LE_LRS8 As Integer
    Public OutMaxPayloadLengthRX_LE_LRS8 As Integer

    'Defines the Test types ----> ACL,SCO or LE
    Public TestType As bt_edr_base.TestType

    'Represents the number of intermod tests to be performed for SMI(s) variant
    Public OutIntermodTestNumber_SMI_Low As Integer = 5
    Public OutIntermodTestNumber_SMI_Mid As Integer = 5
    Public OutIntermodTestNumber_SMI_High As Integer = 5

    'Represents the number of intermod tests to be performed for 2-M variant
    Public OutIntermodTestNumber_2M_Low As Integer = 5
    Public OutIntermodTestNumber_2M_Mid As Integer = 5
    Public OutIntermodTestNumber_2M_High As Integer = 5

    'Represents the number of intermod tests to be performed for 2-M-SMI
    Public OutIntermodTestNumber_SMI_2M_Low As Integer = 5
    Public OutIntermodTestNumber_SMI_2M_Mid As Integer = 5
    Public OutIntermodTestNumber_SMI_2M_High As Integer = 5

    'Defines the center frequency for image frequency and provides a means of adjusting this frequency in the event of filters being out of spec
    Public OutRxImageFreq_SMI_Low As Integer = 0
    Public OutRxImageFreq_SMI_Mid As Integer = 0
    Public OutRxImageFreq_SMI_High As Integer = 0
    Public OutRxImageFreq_2M_Low As Integer = 0
    Public OutRxImageFreq_2M_Mid As Integer = 0
    Public OutRxImageFreq_2M_High As Integer = 0
    Public OutRxImageFreq_2M_SMI_Low As Integer = 0
    Public OutRxImageFreq_2M_SMI_Mid As Integer = 0
    Public OutRxImageFreq_2M_SMI_High As Integer = 0


    ''''''''ADDED PARAMETER'''''
    Public Maximum_TX_Mode_Output_Power As Integer

    'Added by the French Subcontractor
    Public OutAntennaGain As Double

    'Choose the port to which DUT is connected  1.0 -> RFA, 2.0 -> RFB, 3.0 -> RFC
    Public OutConnectionPin As String
    Public OutDelayedLoopback As Boolean

    '***********************************************************************************************************
    '***							EMMI Interface to DUT															***
    '*** It's used for sending respective EMMI commands to DUT.												***
    '***********************************************************************************************************
    Public Shared Function Sent_EMMI(ByRef SentString As String) As Boolean
        Sent_EMMI = False
        Dim re As Boolean = False

        If (IO.File.Exists(ute.gsEmmiConfigPath) = False) Then
            Return False
        End If
        ' SentString is ByRef, so the caller's variable keeps the added CR LF. Sending the same
        ' variable again would carry two line endings.
        SentString = SentString & vbCrLf     'Add CR, LF

        'read config file
        Dim xmlFile As String = ute.gsEmmiConfigPath
        Dim fs As FileStream
        Dim xmlSer As New XmlSerializer(GetType(CommPort))
        Dim g_CommPort As CommPort
        Try
            fs = New FileStream(xmlFile, FileMode.Open)
            g_CommPort = CType(xmlSer.Deserialize(fs), CommPort)
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Close()
            Return False
        End Try
        fs.Close()

        '打开串口
        Try
            ' Port settings come straight from the config file. Parity and stop bits are cast to
            ' the Rs232 enums, so the stored numbers must match those enum values.
            m_CommPort.Open(g_CommPort.comId, g_CommPort.comrate, g_CommPort.comDataBit, CType(g_CommPort.comParity, Rs232.DataParity), CType(g_CommPort.comStopBit, Rs232.DataStopBit), 128)
            m_CommPort.Rts = g_CommPort.comRtsEnable
            m_CommPort.Timeout = g_CommPort.timeOut  'The unit is ms
        Catch ex As Exception
            m_CommPort.Close()
            Return False
        End Try

        '发送命令
        Dim s As String = ""

        Try
            ' Discards bytes left from an earlier exchange so an old "OK" or "ERROR" cannot decide
            ' this result.
            m_CommPort.ClearInputBuffer()
            m_CommPort.Write(SentString)
            ' Gives the device 100 ms to start answering before the first read.
            System.Threading.Thread.Sleep(100)
            ' Reads one byte at a time until Read returns -1, using the Timeout in ms taken from
            ' the config.
            While m_CommPort.Read(1, True) <> -1
                s = s & Chr(m_CommPort.InputStream(0))
                ' The whole text received so far is searched, so a token split across reads is
                ' still found. Whichever of "OK" or "ERROR" completes first decides the result.
                If s.IndexOf("OK") <> -1 Then
                    re = True
                    Exit While
                ElseIf s.IndexOf("ERROR") <> -1 Then
                    re = False
                    Exit While
                End If
            End While
            ' The port is closed on every exit, so the next call reopens it with freshly read
            ' settings.
            m_CommPort.Close()
        Catch ex As Exception
            m_CommPort.Close()
            Return False
        End Try

        Return re
    End Function

    ''' <summary>
    ''' Variant that returns the raw reply. Here success is the default and only an "ERROR" in the
    ''' reply makes it False, so a silent device counts as success.
    ''' </summary>
    Public Shared Function Sent_EMMI(ByRef SentString As String, ByRef ReturnString As String) As Boolean
        Sent_EMMI = False
        Dim re As Boolean = True

        If (IO.File.Exists(ute.gsEmmiConfigPath) = False) Then
            Return False
        End If
        SentString = SentString & vbCrLf     'Add CR, LF

        'read config file
        Dim xmlFile As String = ute.gsEmmiConfigPath
        Dim fs As FileStream
        Dim xmlSer As New XmlSerializer(GetType(CommPort))
        Dim g_CommPort As CommPort
        Try
            fs = New FileStream(xmlFile, FileMode.Open)
            g_CommPort = CType(xmlSer.Deserialize(fs), CommPort)
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Close()
            Return False
        End Try
        fs.Close()

        '打开串口
        Try
            m_CommPort.Open(g_CommPort.comId, g_CommPort.comrate, g_CommPort.comDataBit, CType(g_CommPort.comParity, Rs232.DataParity), CType(g_CommPort.comStopBit, Rs232.DataStopBit), 128)
            m_CommPort.Rts = g_CommPort.comRtsEnable
            m_CommPort.Timeout = g_CommPort.timeOut  'The unit is ms
        Catch ex As Exception
            m_CommPort.Close()
            Return False
        End Try

        '发送命令
        Dim s As String = ""

        Try
            m_CommPort.ClearInputBuffer()
            m_CommPort.Write(SentString)
            System.Threading.Thread.Sleep(100)
            While m_CommPort.Read(1, True) <> -1
                s = s & Chr(m_CommPort.InputStream(0))
                ' There is no early stop on "OK", so reading goes on until Read returns -1 and
                ' ReturnString gets the full reply.
                If s.IndexOf("ERROR") <> -1 Then
                    re = False
                    Exit While
                End If
            End While
            m_CommPort.Close()
            ' ReturnString is assigned only on this path. On any earlier False return it keeps the
            ' caller's value.
            ReturnString = s
        Catch ex As Exception
            m_CommPort.Close()
            Return False
        End Try

        Return re
    End Function
    '***********************************************************************************************************
    '***							END Implementation for OUT Control via Rs232									***
    '***********************************************************************************************************

    Public Function isEqual(tempOUT As edr_out_parameters) As Boolean
        'Compares all paramaters set below to another edr_out_paramaters structure
        If tempOUT Is Nothing Then
            Return False
        End If
        Dim latin1 As System.Text.Encoding
        ' The byte arrays are compared as decoded text. Latin-1 gives each byte its own
        ' character, so only equal arrays decode to the same string.
        latin1 = System.Text.Encoding.GetEncoding(28591)
        'Comparison of Master BD Address
        If latin1.GetString(Me.MasterBdAddress).Equals(latin1.GetString(tempOUT.MasterBdAddress)) = False Then
            Return False
        End If

        'Comparison of Out BD Address
        If latin1.GetString(Me.OutBdAddress).Equals(latin1.GetString(tempOUT.OutBdAddress)) = False Then
            Return False
        End If

        'Comparison of Additional Path Loss
        If Me.OutAdditionalPathLoss <> tempOUT.OutAdditionalPathLoss Then
            Return False
        End If

        'Comparison of Image Frequency
        If Me.OutFxImage <> tempOUT.OutFxImage Then
            Return False
        End If

        'Comparison of High Data Rate Parameters
        If Me.OutHT <> tempOUT.OutHT Or Me.OutHV <> tempOUT.OutHV Then
            Return False
        End If
        'Comparison of Hardware Version
        If Me.OutHWVersion.IndexOf(tempOUT.OutHWVersion) = -1 Then
            Return False
        End If
        'Comparison of Low Data Rate Parameters
        If Me.OutLT <> tempOUT.OutLT Or Me.OutLV <> tempOUT.OutLV Then
            Return False
        End If
        'Comparison of Manufacturer
        If Me.OutManufacturer.IndexOf(tempOUT.OutManufacturer) = -1 Then
            Return False
        End If
        'Comparison of Model
        If Me.OutModel.IndexOf(tempOUT.OutModel) = -1 Then
            Return False
        End If
        'Comparison of Normal Data Rate Parameters
        If Me.OutNT <> tempOUT.OutNT Or Me.OutNV <> tempOUT.OutNV Then
            Return False
        End If
        'Comparison of Perform Inquiry
        If Me.OutPerformInquiryFirst <> tempOUT.OutPerformInquiryFirst Then
            Return False
        End If
        'Comparison of Power Control Parameters
        If Me.OutPowerClass <> tempOUT.OutPowerClass Or Me.OutPowerControlDelay <> tempOUT.OutPowerControlDelay Then
            Return False
        End If
        If Me.OutSupportsPowerControl <> tempOUT.OutSupportsPowerControl Or Me.OutSupportsEnhancedPowerControl <> tempOUT.OutSupportsEnhancedPowerControl Or Me.OutTestModeDelay <> tempOUT.OutTestModeDelay Then
            Return False
        End If
        'Comparison of Software Version
        If Me.OutSWVersion.IndexOf(tempOUT.OutSWVersion) = -1 Then
            Return False
        End If
        'Comparison of Unmodulated portion of Payload
        If Me.OutUnModulatedPart <> tempOUT.OutUnModulatedPart Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Acts only in EMMI mode. Otherwise OPERATION_SKIP lets callers tell "not sent" from "failed".
    ''' eTech is not used here.
    ''' </summary>
    Public Function SwitchOn(eTech As bt_edr_base.BTTechnologyType) As eOUTOPERATIONRESULT
        SwitchOn = eOUTOPERATIONRESULT.OPERATION_SKIP
        If (gsEmmiMode) Then
            Dim SentString As String = "switch on"
            If (Sent_EMMI(SentString)) Then
                SwitchOn = eOUTOPERATIONRESULT.OPERATION_SUCCESS
            Else
                SwitchOn = eOUTOPERATIONRESULT.OPERATION_FAIL
            End If
        End If

    End Function

    ''' <summary>
    ''' LE devices get "ble_reset"; every other technology value gets "reset". Outside EMMI mode the
    ''' result is OPERATION_SKIP.
    ''' </summary>
    Public Function Reset(eTech As bt_edr_base.BTTechnologyType) As eOUTOPERATIONRESULT
        Reset = eOUTOPERATIONRESULT.OPERATION_SKIP
        If (gsEmmiMode) Then
            Dim SentString As String
            If (eTech = bt_edr_base.BTTechnologyType.LE) Then
                SentString = "ble_reset"
                If (Sent_EMMI(SentString)) Then
                    Reset = eOUTOPERATIONRESULT.OPERATION_SUCCESS
                Else
                    Reset = eOUTOPERATIONRESULT.OPERATION_FAIL
                End If
            Else    'TechBasedEDR
                SentString = "reset"
                If (Sent_EMMI(SentString)) Then
                    Reset = eOUTOPERATIONRESULT.OPERATION_SUCCESS
                Else
                    Reset = eOUTOPERATIONRESULT.OPERATION_FAIL
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Same split as Reset: LE uses "ble_test_prepare", all other technologies use "testmode".
    ''' </summary>
    Public Function SetTestMode(eTech As bt_edr_base.BTTechnologyType) As eOUTOPERATIONRESULT
        SetTestMode = eOUTOPERATIONRESULT.OPERATION_SKIP
        If (gsEmmiMode) Then
            Dim SentString As String
            If (eTech = bt_edr_base.BTTechnologyType.LE) Then
                SentString = "ble_test_prepare"    'NOTE: cambridge
                If (Sent_EMMI(SentString)) Then
                    SetTestMode = eOUTOPERATIONRESULT.OPERATION_SUCCESS
                Else
                    SetTestMode = eOUTOPERATIONRESULT.OPERATION_FAIL
                End If
            Else
                SentString = "testmode"    'NOTE: cambridge
                If (Sent_EMMI(SentString)) Then
                    SetTestMode = eOUTOPERATIONRESULT.OPERATION_SUCCESS
                Else
                    SetTestMode = eOUTOPERATIONRESULT.OPERATION_FAIL
                End If
            End If
        End If

    End Function
#Region "BC4 EMMI"

    '以下几个函数通过串口发送 EMMI 命令, 应用于 BC4 与 OUT 的接口上
    'OUT 发送 ET 事件通知 BC4 要求 set EMMI mode, UTE 接在 BC4 上, 所以上层并没有通过 ET 事件调用该OUT函数的接口
    'BC4 在设置 EMMI 模式后, 就可以通过 EMMI 命令控制 OUT 了, 控制代码的接口与 BC5 模式无异

    Public Shared Function SendOutCommand(ByRef cCommand As cOutCommands) As Boolean
        Return (SendOutCommand(cCommand, New cOutParameterSet(), True, "", ""))

    End Function
    Public Shared Function SendOutCommand(ByRef cCommand As cOutCommands, ByVal Parameters As cOutParameterSet) As Boolean
        Return (SendOutCommand(cCommand, Parameters, True, "", ""))
    End Function
    ''' <summary>
    ''' Dispatches on cCommand.eControlHardware. fullCommandSequence and receiveString matter only
    ''' for BTCLI, ADB and SSH, and sendString also for TwoWire; RS232, USB and the CSR links always
    ''' send the full command. An unlisted hardware value returns False. Every path, failures
    ''' included, ends with the 250 ms wait.
    ''' </summary>
    Public Shared Function SendOutCommand(ByRef cCommand As cOutCommands, ByVal Parameters As cOutParameterSet, ByVal fullCommandSequence As Boolean, ByVal sendString As String, ByVal receiveString As String) As Boolean
        SendOutCommand = False
        CommandLineInterface.sDebugModeLastReceived = ""

        'which OUT is about to be controled ?
        Select Case cCommand.eControlHardware
            ' The HCI helper, the two-wire helper and the command-line interface are all shut
            ' before BTCLI starts, so no other link stays open during the command.
            Case CONTROL_HARDWARE.HW_BTCLI
                'close TwoWire port because we will stay in testmode-CLI now
                cHciCommandHelper.Uninitialize()
                cTwoWiresCommandHelper.Uninitialize()
                CommandLineInterface.Uninitialize()

                'note: connect/disconnect/connect of BTCLI is required
                '      otherwise the OUT will be set to default configuration after each BTCLI reconnect
                System.Threading.Thread.Sleep(500)

                'initialize BTCLI, if not open
                If CommandLineInterface.bBTCLILoaded = False Then
                    'close ADB port if already open
                    If CommandLineInterface.bADBLoaded = True Then
                        CommandLineInterface.Uninitialize()
                    End If
                    'init BTCLI
                    BTCLI.Initialize(ute.gsBtcliConfigPath)
                End If

                'handle command
                If fullCommandSequence Then
                    If BTCLI.SendHCICommand(cCommand) = SEND_RESULT.OK Then
                        SendOutCommand = True
                    End If
                Else
                    If BTCLI.SendSingleHCICommandStep(cCommand, sendString, receiveString) = SEND_RESULT.OK Then
                        SendOutCommand = True
                    End If
                End If

                'close BTCLI port because when the manual tests starts the BTCLI must be closed
                'otherwise the device will be instructed with wrong setting.
                'This fixes the pairing problems with the ISuT_Setup
                CommandLineInterface.Uninitialize()

            ' Unlike BTCLI, ADB is left loaded after the command. A later RS232, USB or BTCLI
            ' command closes it.
            Case CONTROL_HARDWARE.HW_ADB
                'close TwoWire port because we will stay in testmode-CLI now
                cHciCommandHelper.Uninitialize()
                cTwoWiresCommandHelper.Uninitialize()

                'note: connect/disconnect/connect of ADB is required
                '      otherwise the OUT will be set to default configuration after each ADB reconnect
                System.Threading.Thread.Sleep(500)

                Dim sSerial As String = ""

                'initialize ADB, if not open
                If CommandLineInterface.bADBLoaded = False Then
                    'close BTCLI port if already open
                    If CommandLineInterface.bBTCLILoaded = True Then
                        CommandLineInterface.Uninitialize()
                    End If
                    'init BTCLI
                    sSerial = ADB.Initialize(ute.gsAdbConfigPath)
                End If

                'handle command
                If fullCommandSequence Then
                    If ADB.SendHCICommand(sSerial, cCommand) = SEND_RESULT.OK Then
                        SendOutCommand = True
                    End If
                Else
                    If ADB.SendSingleHCICommandStep(sSerial, cCommand, sendString, receiveString) = SEND_RESULT.OK Then
                        SendOutCommand = True
                    End If
                End If

            ' A new two-wire helper is built for each call. Shared state is uninitialized before
            ' and, through Finally, after the send, so the link is released even when sending
            ' throws.
            Case CONTROL_HARDWARE.HW_TwoWire
                Try
                    cTwoWiresCommandHelper.Uninitialize()
                    Dim cTwoWiresCommandHelperPort As New cTwoWiresCommandHelper(ute.gsSerialConfigPath)
                    If fullCommandSequence Then
                        If cTwoWiresCommandHelperPort.SendCommand_AllSteps(cCommand, Parameters) = SEND_RESULT.OK Then
                            SendOutCommand = True
                        End If
                    Else
                        If cTwoWiresCommandHelperPort.SendCommand_SingleStep(cCommand, Parameters, sendString) = SEND_RESULT.OK Then
                            ' Only this single-step path logs the message and response.
                            cTwoWiresCommandHelperPort.AddMessageAndResponseToLog(cCommand)
                            SendOutCommand = True
                        End If
                    End If
                Finally
                    cTwoWiresCommandHelper.Uninitialize()
                End Try

            Case CONTROL_HARDWARE.HW_RS232
                Dim cHciCommandHelperPort As cHciCommandHelper = Nothing
                'close BTCLI port if already open
                Dim bTryAgain As Boolean = True
                If CommandLineInterface.bADBLoaded Or CommandLineInterface.bBTCLILoaded Then
                    CommandLineInterface.Uninitialize()
                End If

                ' One retry: the first exception uninitializes the shared HCI helper and the
                ' helper is built again. A second exception propagates to the caller.
                Do
                    Try
                        'init BTCLI
                        cHciCommandHelperPort = New cHciCommandHelper(ute.gsSerialConfigPath)
                        If cHciCommandHelperPort.SendHCICommand(cCommand) = SEND_RESULT.OK Then
                            SendOutCommand = True
                        End If
                        Exit Do
                    Catch ex As Exception
                        If bTryAgain = True Then
                            bTryAgain = False
                            cHciCommandHelper.Uninitialize()
                        Else
                            Throw ex
                        End If
                    Finally
                    End Try
                Loop
            ' Uses the shared m_USBPort. The helper is uninitialized before and after the send,
            ' even on an exception.
            Case CONTROL_HARDWARE.HW_USB
                Dim cHciCommandHelperPort As cHciCommandHelper = Nothing
                'close ADB/BTCLI port if already open
                If CommandLineInterface.bADBLoaded Or CommandLineInterface.bBTCLILoaded Then
                    CommandLineInterface.Uninitialize()
                End If
                Try
                    cHciCommandHelper.Uninitialize()
                    cHciCommandHelperPort = New cHciCommandHelper(m_USBPort)
                    If cHciCommandHelperPort.SendHCICommand(cCommand) = SEND_RESULT.OK Then
                        SendOutCommand = True
                    End If
                Finally
                    cHciCommandHelper.Uninitialize()
                End Try

            ' The three CSR hardware kinds go through the same shell, and no other link is closed
            ' first.
            Case CONTROL_HARDWARE.HW_CSRUSB, CONTROL_HARDWARE.HW_CSRuEnergy, CONTROL_HARDWARE.HW_CSRSPI
                If (CSR_USB_Shell.SendHCICommand(cCommand) = SEND_RESULT.OK) Then SendOutCommand = True

            ' On success the SSH shell stays open for later commands. If Initialize returns False
            ' the result is False without an exception; any exception closes the shell and is
            ' rethrown.
            Case CONTROL_HARDWARE.HW_SSH
                Try
                    If SSH_Shell.Initialize() Then
                        'handle command
                        If fullCommandSequence Then
                            If SSH_Shell.SendHCICommand(cCommand) = SEND_RESULT.OK Then
                                SendOutCommand = True
                            End If
                        Else
                            If SSH_Shell.SendSingleHCICommandStep(cCommand, sendString, receiveString) = SEND_RESULT.OK Then
                                SendOutCommand = True
                            End If
                        End If
                    End If
                Catch ve As Exception
                    SSH_Shell.Uninitialize()
                    Throw ve
                End Try

            Case CONTROL_HARDWARE.HW_Manual
                If (cCommand.eCommandType = COMMAND_TYPE.EXECUTION) Or True Then
                    ' Blocks until the operator answers: OK counts as sent, Cancel as failed.
                    ' SystemModal keeps the prompt above other windows.
                    If MsgBox(cCommand.sCommandInHexStr, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal, "Interaction to OUT required") = MsgBoxResult.Ok Then
                        SendOutCommand = True
                    End If
                Else
                    cCommand.sResultStringInHex = InputBox(cCommand.sCommandInHexStr, "Interaction to OUT required", "#")
                    SendOutCommand = True
                End If

            ' Reports success without contacting the device.
            Case CONTROL_HARDWARE.HW_SkipCommand
                SendOutCommand = True

        End Select

        'general delay time after testmode command (250ms) to make sure the OUT has been reset
        System.Threading.Thread.Sleep(250)

    End Function

    ''' <summary>
    ''' Same dispatch as SendOutCommand, except that the TwoWire link uses the AE send methods and
    ''' does not log single steps. Keep both in step when changing any other branch.
    ''' </summary>
    Public Shared Function SendAEOutCommand(ByRef cCommand As cOutCommands, ByVal Parameters As cOutParameterSet, ByVal fullCommandSequence As Boolean, ByVal sendString As String, ByVal receiveString As String) As Boolean
        SendAEOutCommand = False
        CommandLineInterface.sDebugModeLastReceived = ""

        'which OUT is about to be controled ?
        Select Case cCommand.eControlHardware
            Case CONTROL_HARDWARE.HW_BTCLI
                'close TwoWire port because we will stay in testmode-CLI now
                cHciCommandHelper.Uninitialize()
                cTwoWiresCommandHelper.Uninitialize()
                CommandLineInterface.Uninitialize()

                'note: connect/disconnect/connect of BTCLI is required
                '      otherwise the OUT will be set to default configuration after each BTCLI reconnect
                System.Threading.Thread.Sleep(500)

                'initialize BTCLI, if not open
                If CommandLineInterface.bBTCLILoaded = False Then
                    'close ADB port if already open
                    If CommandLineInterface.bADBLoaded = True Then
                        CommandLineInterface.Uninitialize()
                    End If
                    'init BTCLI
                    BTCLI.Initialize(ute.gsBtcliConfigPath)
                End If

                'handle command
                If fullCommandSequence Then
                    If BTCLI.SendHCICommand(cCommand) = SEND_RESULT.OK Then
                        SendAEOutCommand = True
                    End If
                Else
                    If BTCLI.SendSingleHCICommandStep(cCommand, sendString, receiveString) = SEND_RESULT.OK Then
                        SendAEOutCommand = True
                    End If
                End If

                'close BTCLI port because when the manual tests starts the BTCLI must be closed
                'otherwise the device will be instructed with wrong setting.
                'This fixes the pairing problems with the ISuT_Setup
                CommandLineInterface.Uninitialize()

            Case CONTROL_HARDWARE.HW_ADB
                'close TwoWire port because we will stay in testmode-CLI now
                cHciCommandHelper.Uninitialize()
                cTwoWiresCommandHelper.Uninitialize()

                'note: connect/disconnect/connect of ADB is required
                '      otherwise the OUT will be set to default configuration after each ADB reconnect
                System.Threading.Thread.Sleep(500)

                Dim sSerial As String = ""

                'initialize ADB, if not open
                If CommandLineInterface.bADBLoaded = False Then
                    'close BTCLI port if already open
                    If CommandLineInterface.bBTCLILoaded = True Then
                        CommandLineInterface.Uninitialize()
                    End If
                    'init BTCLI
                    sSerial = ADB.Initialize(ute.gsAdbConfigPath)
                End If

                'handle command
                If fullCommandSequence Then
                    If ADB.SendHCICommand(sSerial, cCommand) = SEND_RESULT.OK Then
                        SendAEOutCommand = True
                    End If
                Else
                    If ADB.SendSingleHCICommandStep(sSerial, cCommand, sendString, receiveString) = SEND_RESULT.OK Then
                        SendAEOutCommand = True
                    End If
                End If

            Case CONTROL_HARDWARE.HW_TwoWire
                Try
                    cTwoWiresCommandHelper.Uninitialize()
                    Dim cTwoWiresCommandHelperPort As New cTwoWiresCommandHelper(ute.gsSerialConfigPath)
                    If fullCommandSequence Then
                        If cTwoWiresCommandHelperPort.SendAECommand_AllSteps(cCommand, Parameters) = SEND_RESULT.OK Then
                            SendAEOutCommand = True
                        End If
                    Else
                        If cTwoWiresCommandHelperPort.SendAECommand_SingleStep(cCommand, Parameters, sendString) = SEND_RESULT.OK Then
                            SendAEOutCommand = True
                        End If
                    End If
                Finally
                    cTwoWiresCommandHelper.Uninitialize()
                End Try

            Case CONTROL_HARDWARE.HW_RS232
                Dim cHciCommandHelperPort As cHciCommandHelper = Nothing
                'close BTCLI port if already open
                Dim bTryAgain As Boolean = True
                If CommandLineInterface.bADBLoaded Or CommandLineInterface.bBTCLILoaded Then
                    CommandLineInterface.Uninitialize()
                End If

                Do
                    Try
                        'init BTCLI
                        cHciCommandHelperPort = New cHciCommandHelper(ute.gsSerialConfigPath)
                        If cHciCommandHelperPort.SendHCICommand(cCommand) = SEND_RESULT.OK Then
                            SendAEOutCommand = True
                        End If
                        Exit Do
                    Catch ex As Exception
                        If bTryAgain = True Then
                            bTryAgain = False
                            cHciCommandHelper.Uninitialize()
                        Else
                            Throw ex
                        End If
                    Finally
                    End Try
                Loop
            Case CONTROL_HARDWARE.HW_USB
                Dim cHciCommandHelperPort As cHciCommandHelper = Nothing
                'close ADB/BTCLI port if already open
                If CommandLineInterface.bADBLoaded Or CommandLineInterface.bBTCLILoaded Then
                    CommandLineInterface.Uninitialize()
                End If
                Try
                    cHciCommandHelper.Uninitialize()
                    cHciCommandHelperPort = New cHciCommandHelper(m_USBPort)
                    If cHciCommandHelperPort.SendHCICommand(cCommand) = SEND_RESULT.OK Then
                        SendAEOutCommand = True
                    End If
                Finally
                    cHciCommandHelper.Uninitialize()
                End Try

            Case CONTROL_HARDWARE.HW_CSRUSB, CONTROL_HARDWARE.HW_CSRuEnergy, CONTROL_HARDWARE.HW_CSRSPI
                If (CSR_USB_Shell.SendHCICommand(cCommand) = SEND_RESULT.OK) Then SendAEOutCommand = True

            Case CONTROL_HARDWARE.HW_SSH
                Try
                    If SSH_Shell.Initialize() Then
                        'handle command
                        If fullCommandSequence Then
                            If SSH_Shell.SendHCICommand(cCommand) = SEND_RESULT.OK Then
                                SendAEOutCommand = True
                            End If
                        Else
                            If SSH_Shell.SendSingleHCICommandStep(cCommand, sendString, receiveString) = SEND_RESULT.OK Then
                                SendAEOutCommand = True
                            End If
                        End If
                    End If
                Catch ve As Exception
                    SSH_Shell.Uninitialize()
                    Throw ve
                End Try

            Case CONTROL_HARDWARE.HW_Manual
                If (cCommand.eCommandType = COMMAND_TYPE.EXECUTION) Or True Then
                    If MsgBox(cCommand.sCommandInHexStr, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal, "Interaction to OUT required") = MsgBoxResult.Ok Then
                        SendAEOutCommand = True
                    End If
                Else
                    cCommand.sResultStringInHex = InputBox(cCommand.sCommandInHexStr, "Interaction to OUT required", "#")
                    SendAEOutCommand = True
                End If

            Case CONTROL_HARDWARE.HW_SkipCommand
                SendAEOutCommand = True

        End Select

        'general delay time after testmode command (250ms) to make sure the OUT has been reset
        System.Threading.Thread.Sleep(250)

    End Function
#End Region

End Class
