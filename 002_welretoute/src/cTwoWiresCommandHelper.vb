''' <summary>
''' Sends the "Serial - Two-Wire" steps of the command tree to the device under test as 16-bit
''' words on the serial port of the CommPort file, most significant byte first, and checks the
''' 16-bit answer of each. A step's hex gives the word: "0x8000" transmitter test, "0x4000"
''' receiver test, "0xC000" test end, "0x0000" reset, "0x02&lt;PHY&gt;" and "0x03&lt;SMI&gt;" with the
''' PHY and StableModulationIndex of the parameter set as the low byte. The parameter set fills
''' the C_TWOWIRECOMMAND_* fields of test words: the channel (Frequency - 2402) / 2 in bits 13-8,
''' and for the transmitter test PacketLength in bits 7-2 and Payload in bits 1-0. The answer is a
''' status (0x0000 = success, bit 0 = error) or, with bit 15 set, a packet report whose low 15
''' bits, the packet count, go to sResultStringInHex.
''' </summary>
Public Class cTwoWiresCommandHelper

    ''' <summary>
    ''' Shared like cHciCommandHelper's port, so Uninitialize closes it for every instance.
    ''' </summary>
    Private Shared m_CommPort As Rs232

    Public Sub New(ByVal sConfigFile As String)
        Dim config As CommPort = CType(LoadConfigurationFromXml(sConfigFile, GetType(CommPort)), CommPort)

        ' The HCI helper opens the same port from the same file; only one may hold it.
        cHciCommandHelper.Uninitialize(False)
        Uninitialize()
        m_CommPort = New Rs232()
        m_CommPort.Open(config.comId, config.comrate, config.comDataBit, config.comParity, config.comStopBit, 512)
        m_CommPort.Rts = config.comRtsEnable
        m_CommPort.Timeout = config.timeOut
    End Sub

    ''' <summary>
    ''' Runs every tree step of the command in order, each step's sReceive as the expected answer.
    ''' Stops at the first step that is not OK.
    ''' </summary>
    Public Function SendCommand_AllSteps(ByRef cCommand As cOutCommands, ByVal Parameters As cOutParameterSet) As SEND_RESULT
        Dim result As SEND_RESULT = SEND_RESULT.ERROR_UNKNOWN
        For Each stepItem As cStep In Tree_Interface.tree.selectTree_Interface(cOUT_Command_Definition_Dialog.HW_TwoWire).selectInterfaceCommand(cCommand.sCommandName).stepList
            cCommand.sCommandResponseInHex = stepItem.sReceive
            result = SendCommand_SingleStep(cCommand, Parameters, stepItem.sSend)
            If result <> SEND_RESULT.OK Then Exit For
        Next
        Return result
    End Function

    ''' <summary>
    ''' Sends one word and checks its answer against cCommand.sCommandResponseInHex, where "X" passes
    ''' any digit ("0x8XXX") and an empty string passes any answer. An empty sendString sends
    ''' nothing. A wrong or missing answer throws OUTException. sCommandInHexStr gets the word sent.
    ''' </summary>
    Public Function SendCommand_SingleStep(ByRef cCommand As cOutCommands, ByVal Parameters As cOutParameterSet, ByVal sendString As String) As SEND_RESULT
        If sendString.Trim().Length = 0 Then Return SEND_RESULT.OK

        Dim word As Integer = Convert.ToInt32(sendString.Replace("<PHY>", Parameters.PHY.ToString("X2")).Replace("<SMI>", Parameters.StableModulationIndex.ToString("X2")), 16)
        Dim channelField As Integer = (((Parameters.Frequency - 2402) \ 2) << 8) And C_TWOWIRECOMMAND_FREQUENCY_MASK
        ' Bits 15-14, the command, are the bits of the test end mask.
        Select Case word And C_TWOWIRECOMMAND_TESTEND_MASK
            Case C_TWOWIRECOMMAND_RCVTEST_MASK
                word = word Or channelField
            Case C_TWOWIRECOMMAND_TRMTEST_MASK
                word = word Or channelField Or ((Parameters.PacketLength << 2) And C_TWOWIRECOMMAND_PACKET_LENGTH_MASK) Or (Parameters.Payload And &H3)
        End Select
        cCommand.sCommandInHexStr = "0x" & word.ToString("X4")

        m_CommPort.ClearInputBuffer()
        m_CommPort.Write(New Byte() {CByte(word >> 8), CByte(word And &HFF)})

        Dim received As String = "[Empty]"
        If m_CommPort.Read(2, True) = 2 Then
            Dim answer As Integer = (CInt(m_CommPort.InputStream(0)) << 8) Or m_CommPort.InputStream(1)
            received = "0x" & answer.ToString("X4")
            If (answer And Not C_TWOWIRECOMMAND_PACKETCOUNT_MASK) <> 0 Then
                cCommand.sResultStringInHex = (answer And C_TWOWIRECOMMAND_PACKETCOUNT_MASK).ToString("X4")
            End If
        End If
        sDebugModeLastReceived = received

        If cCommand.sCommandResponseInHex.Length = 0 OrElse received Like cCommand.sCommandResponseInHex.Replace("X", "?") Then
            Return SEND_RESULT.OK
        End If
        Throw New OUTException("Serial - Two-Wire: Error: Failed to receive expected command response." & vbNewLine & _
                               "Command: " & convertToReadableCommandName(cCommand.sCommandName) & vbNewLine & _
                               "Sent: " & cCommand.sCommandInHexStr & vbNewLine & _
                               "Expected: " & cCommand.sCommandResponseInHex & vbNewLine & _
                               "Received: " & received)
    End Function

    ''' <summary>
    ''' For the Automation Explorer: as SendCommand_AllSteps, with the test parameters read from the
    ''' hex appended to sCommandInHexStr (see AEParameters).
    ''' </summary>
    Public Function SendAECommand_AllSteps(ByRef cCommand As cOutCommands, ByVal Parameters As cOutParameterSet) As SEND_RESULT
        Return SendCommand_AllSteps(cCommand, AEParameters(cCommand, Parameters))
    End Function

    Public Function SendAECommand_SingleStep(ByRef cCommand As cOutCommands, ByVal Parameters As cOutParameterSet, ByVal sendString As String) As SEND_RESULT
        Return SendCommand_SingleStep(cCommand, AEParameters(cCommand, Parameters), sendString)
    End Function

    ''' <summary>
    ''' The explorer passes default parameters and appends the test's HCI parameter bytes to the
    ''' step's word (cOUT_Command_Definition_Dialog.performCommandStep), as the HCI helper reads its
    ''' tags from the command's last bytes: transmitter tests channel, length, payload (, PHY);
    ''' receiver tests channel (, PHY, modulation index). Without such bytes Parameters stays.
    ''' </summary>
    Private Shared Function AEParameters(ByVal cCommand As cOutCommands, ByVal Parameters As cOutParameterSet) As cOutParameterSet
        Dim count As Integer
        Dim transmitter As Boolean = True
        Select Case cCommand.sCommandName
            Case gs_CommandName_LE_TxTest : count = 3
            Case gs_CommandName_LE_TxTest_2M : count = 4
            Case gs_CommandName_LE_RxTest : count = 1 : transmitter = False
            Case gs_CommandName_LE_RxTest_2M : count = 3 : transmitter = False
            Case Else : Return Parameters
        End Select
        Dim hex As String = cCommand.sCommandInHexStr
        If hex.Length < "0x0000".Length + 2 * count Then Return Parameters

        Dim bytes As Byte() = HexStringToByteArray(hex.Substring(hex.Length - 2 * count))
        Dim result As New cOutParameterSet()
        result.Frequency = 2402 + 2 * bytes(0)
        result.PHY = Parameters.PHY
        result.StableModulationIndex = Parameters.StableModulationIndex
        If transmitter Then
            result.PacketLength = bytes(1)
            result.Payload = bytes(2)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Writes Send, Expected and Received to the log, as cHciCommandHelper does.
    ''' </summary>
    Public Function AddMessageAndResponseToLog(ByRef cCommand As cOutCommands) As Boolean
        Return New cHciCommandHelper().AddMessageAndResponseToLog(cCommand)
    End Function

    ''' <summary>
    ''' Closes the port; errors are swallowed.
    ''' </summary>
    Public Shared Sub Uninitialize()
        Try
            If m_CommPort IsNot Nothing Then m_CommPort.Close()
        Catch ex As Exception
        End Try
        m_CommPort = Nothing
    End Sub

End Class
