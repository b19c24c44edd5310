Option Explicit On
Imports System


Imports System.IO
Imports System.Threading
Imports System.Timers

'******************************************************************
'** STANDARD METHODS FOR AN OUT INTERFACE LOOK LIKE THIS
'** INITIALIZE()
'** DISPATCH()
'** UNINITIALIZE()
'** WRITETOLOG()
'******************************************************************

Public Class ADB

    Private _qualifier As String = ""
    ''' <summary>
    ''' These are Shared, so the whole class has one wait at a time. A second wait replaces the
    ''' timer and resets the flag of the first.
    ''' </summary>
    Private Shared waitTimer As Timers.Timer
    Private Shared waitTimerElapsed As Boolean = False

#Region "ADB Handler Code"

    ''' <summary>
    ''' This builds the hcitool cmd line for a command: the opcode group, then the command
    ''' within the group, then the parameter bytes. An unknown name throws TestCaseException.
    ''' </summary>
    Private Shared Function getStringBasedOnCommandName(ByVal command As cOutCommands) As String
        Const ADB_SHELL_COMMAND_HEAD As String = "hcitool cmd "
        'Run the variant command that has needed data.

        ' in LE we want to be able to set the channel.
        ' in BT we want to be able to change the role.

        Dim hexChannel, hexLength, hexPayload As String     ' The LE test parameters

        Select Case command.sCommandName
            ' Classic reset and LE reset send the same command.
            Case ute.gs_CommandName_Classic_Reset : Return ADB_SHELL_COMMAND_HEAD & "3 3"
            Case ute.gs_CommandName_Classic_SEF : Return ADB_SHELL_COMMAND_HEAD & "3 5 2 0 2" ' Set event filter for connection setup
            Case ute.gs_CommandName_Classic_WSE : Return ADB_SHELL_COMMAND_HEAD & "3 1a 3" ' Write scan enable
            Case ute.gs_CommandName_Classic_EDUTM : Return ADB_SHELL_COMMAND_HEAD & "6 3" ' Enable device under test mode

            Case ute.gs_CommandName_LE_Reset
                Return ADB_SHELL_COMMAND_HEAD & "3 3"

            Case ute.gs_CommandName_LE_TxTest
                ' The parameters are read at fixed offsets 10, 12 and 14 of the hex string, so
                ' it must hold at least 16 characters or Substring throws.
                hexChannel = command.sCommandInHexStr.Substring(10, 2)
                hexLength = command.sCommandInHexStr.Substring(12, 2)
                hexPayload = command.sCommandInHexStr.Substring(14, 2)
                Return ADB_SHELL_COMMAND_HEAD & "8 1E " & hexChannel & " " & hexLength & " " & hexPayload
            Case ute.gs_CommandName_LE_RxTest
                hexChannel = command.sCommandInHexStr.Substring(10, 2) ' Resolve pattern for channel
                Return ADB_SHELL_COMMAND_HEAD & "8 1D " & hexChannel
            Case ute.gs_CommandName_LE_TestEnd
                ' The 150 ms pause is taken every time the TestEnd string is built, before it
                ' is returned.
                System.Threading.Thread.Sleep(150)
                Return ADB_SHELL_COMMAND_HEAD & "8 1F"
            Case Else
                Throw New TestCaseException("ADB: Command not supported: " & command.sCommandName)
        End Select
    End Function

    ''' <summary>
    ''' Replaces the known parameter flags in the send string with the parameters of the command
    ''' </summary>
    ''' <param name="commandName">The expected name of the command. For example "TxTest"</param>
    ''' <param name="CommandWithParams">The command and parameters as sent by the tree. E.g "s_TxTest|25|40|XX|XX|XX|XX|XX"</param>
    ''' <param name="sendString">The target string to do replacements into. E.g "PACKET_TYPE: <F,H>"</param>
    ''' <remarks></remarks>
    Private Shared Function ReplaceKnownCommandFlags(ByVal commandName As String, _
                                                     ByVal CommandWithParams As String, _
                                                     ByVal sendString As String) As String
        Dim hexParam1, hexParam2, hexParam3, hexParam4 As String ' The command's parameter pairs, in flag order
        Dim decParam1, decParam2, decParam3, decParam4 As String ' Their decimal values

        Select Case commandName
            Case ute.gs_CommandName_LE_TxTest_2M
                ' A command string shorter than the required length leaves the send string
                ' unchanged through the final Return. The same holds in every case below.
                If (CommandWithParams.Length >= 8) Then
                    If sendString.Contains("<F,H>") Or sendString.Contains("<L,H>") Or sendString.Contains("<P,H>") Or sendString.Contains("<PHY,H>") Or sendString.Contains("<F,D>") Or sendString.Contains("<L,D>") Or sendString.Contains("<P,D>") Or sendString.Contains("<PHY,D>") Or sendString.Contains("<F>") Or sendString.Contains("<L>") Or sendString.Contains("<P>") Or sendString.Contains("<PHY>") Then
                        ' The parameters are the last four 2-character pairs of the command
                        ' string, for <F>, <L>, <P> and <PHY> in that order. They are read
                        ' from the end, so any prefix before them is ignored.
                        hexParam1 = CommandWithParams.Substring(CommandWithParams.Length - 8, 2)
                        decParam1 = Convert.ToInt32(hexParam1, 16).ToString

                        hexParam2 = CommandWithParams.Substring(CommandWithParams.Length - 6, 2)
                        decParam2 = Convert.ToInt32(hexParam2, 16).ToString

                        hexParam3 = CommandWithParams.Substring(CommandWithParams.Length - 4, 2)
                        decParam3 = Convert.ToInt32(hexParam3, 16).ToString

                        hexParam4 = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
                        decParam4 = Convert.ToInt32(hexParam4, 16).ToString

                        ' The ,H forms and the bare forms insert the hex pair as it is, and
                        ' the ,D forms insert its decimal value. Convert.ToInt32 throws
                        ' FormatException on a non-hex pair, but the pairs are parsed only
                        ' when a flag is present.
                        sendString = sendString.Replace("<F,H>", hexParam1).Replace("<L,H>", hexParam2).Replace("<P,H>", hexParam3).Replace("<PHY,H>", hexParam4) ' Replaces the flag with the parameter
                        sendString = sendString.Replace("<F>", hexParam1).Replace("<L>", hexParam2).Replace("<P>", hexParam3).Replace("<PHY>", hexParam4) ' Replaces the flag with the parameter

                        sendString = sendString.Replace("<F,D>", decParam1).Replace("<L,D>", decParam2).Replace("<P,D>", decParam3).Replace("<PHY,D>", decParam4) ' Replaces the flag with the parameter
                    Else
                        Return sendString
                    End If
                End If
            Case ute.gs_CommandName_LE_RxTest_2M
                If (CommandWithParams.Length >= 6) Then
                    If sendString.Contains("<F,H>") Or sendString.Contains("<PHY,H>") _
                        Or sendString.Contains("<MI,H>") Or sendString.Contains("<F,D>") _
                        Or sendString.Contains("<PHY,D>") Or sendString.Contains("<MI,D>") _
                        Or sendString.Contains("<F>") Or sendString.Contains("<PHY>") _
                        Or sendString.Contains("<MI>") Then
                        ' This works like the 2M Tx case, but with three pairs: <F>, <PHY> and
                        ' <MI>, taken from the last six characters.
                        hexParam1 = CommandWithParams.Substring(CommandWithParams.Length - 6, 2)
                        decParam1 = Convert.ToInt32(hexParam1, 16).ToString
                        hexParam2 = CommandWithParams.Substring(CommandWithParams.Length - 4, 2)
                        decParam2 = Convert.ToInt32(hexParam2, 16).ToString
                        hexParam3 = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
                        decParam3 = Convert.ToInt32(hexParam3, 16).ToString
                        sendString = sendString.Replace("<F,H>", hexParam1).Replace("<PHY,H>", hexParam2).Replace("<MI,H>", hexParam3)
                        sendString = sendString.Replace("<F>", hexParam1).Replace("<PHY>", hexParam2).Replace("<MI>", hexParam3)
                        sendString = sendString.Replace("<F,D>", decParam1).Replace("<PHY,D>", decParam2).Replace("<MI,D>", decParam3)
                        Return sendString
                    Else
                        Return sendString
                    End If
                End If


            Case ute.gs_CommandName_LE_TxTest
                If (CommandWithParams.Length >= 6) Then
                    If sendString.Contains("<F,H>") Or sendString.Contains("<L,H>") Or sendString.Contains("<P,H>") Or sendString.Contains("<F,D>") Or sendString.Contains("<L,D>") Or sendString.Contains("<P,D>") Or sendString.Contains("<F>") Or sendString.Contains("<L>") Or sendString.Contains("<P>") Then

                        ' With params ending "0A2502", <F,H> becomes "0A" and <F,D> becomes
                        ' "10", <L,H> becomes "25" and <L,D> becomes "37", and <P,H> becomes
                        ' "02" and <P,D> becomes "2".
                        hexParam1 = CommandWithParams.Substring(CommandWithParams.Length - 6, 2)
                        decParam1 = Convert.ToInt32(hexParam1, 16).ToString

                        hexParam2 = CommandWithParams.Substring(CommandWithParams.Length - 4, 2)
                        decParam2 = Convert.ToInt32(hexParam2, 16).ToString

                        hexParam3 = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
                        decParam3 = Convert.ToInt32(hexParam3, 16).ToString


                        sendString = sendString.Replace("<F,H>", hexParam1).Replace("<L,H>", hexParam2).Replace("<P,H>", hexParam3) ' Replaces the flag with the parameter
                        sendString = sendString.Replace("<F>", hexParam1).Replace("<L>", hexParam2).Replace("<P>", hexParam3) ' Replaces the flag with the parameter

                        sendString = sendString.Replace("<F,D>", decParam1).Replace("<L,D>", decParam2).Replace("<P,D>", decParam3) ' Replaces the flag with the parameter
                    Else
                        Return sendString
                    End If
                End If
            Case ute.gs_CommandName_LE_RxTest
                If (CommandWithParams.Length >= 2) Then 'Replace results with actual data
                    If sendString.Contains("<F,H>") Or sendString.Contains("<F,D>") Or sendString.Contains("<F>") Then
                        ' Only the last pair is used, and only for the <F> flags.
                        hexParam1 = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
                        decParam1 = Convert.ToInt32(hexParam1, 16).ToString
                        sendString = sendString.Replace("<F,H>", hexParam1) ' Replaces the flag with the parameter
                        sendString = sendString.Replace("<F>", hexParam1) ' Replaces the flag with the parameter
                        sendString = sendString.Replace("<F,D>", decParam1) ' Replaces the flag with the parameter
                        Return sendString
                    Else
                        Return sendString
                    End If
                End If
            Case Else
        End Select

        Return sendString

    End Function

    Public Shared Sub prepCommand(ByRef rCommand As cOutCommands, ByVal sendString As String, ByVal receiveString As String)

        ' The filled-in send string replaces sCommandInHexStr, so the raw parameters are gone
        ' after this call. SendHCICommand restores its saved copy before every step for that
        ' reason.
        rCommand.sCommandInHexStr = ReplaceKnownCommandFlags(rCommand.sCommandName, rCommand.sCommandInHexStr, sendString)

        rCommand.sCommandResponseInHex = receiveString
        ' Only QUERYRESULTAPPENDED keeps the full receive pattern, which
        ' checkFullCommandResponseAgainstTree needs to locate the result. Every other type
        ' compares against the wiped form.
        If rCommand.eCommandType <> COMMAND_TYPE.QUERYRESULTAPPENDED Then
            rCommand.sCommandResponseInHex = CommandLineInterface.wipeForQueryOnly(receiveString)
        End If
    End Sub


    ''' <summary>
    ''' Waits on timer continues if elapsed
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function waitOnTimer() As Boolean
        ' This polls once a second, so a wait returns up to about one second after the timer
        ' fires; a 3 s wait takes between 3 and 4 s. waitTimer must already be set, because it
        ' is Nothing until the first <WAIT,n> command.
        While (waitTimerElapsed = False And waitTimer.Enabled = True)
            Threading.Thread.Sleep(1000)
        End While

        'If the timer is enabled then it's because we're finished => disable it
        waitTimer.Enabled = False

        'Set the flag high
        waitTimerElapsed = True

        Return True
    End Function

    ''' <summary>
    ''' Indicates elapsed timer by setting the elapsed flag to true
    ''' </summary>
    ''' <param name="source"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Shared Sub OnTimedEvent(source As Object, e As ElapsedEventArgs)

        waitTimerElapsed = True

    End Sub

    ''' <summary>
    '''  Waits on the specified delay in seconds
    ''' </summary>
    ''' <param name="sendCommand">Sending command string</param>
    ''' <returns> False when there is no waiting; True if there's waiting </returns>
    ''' <remarks></remarks>
    Public Shared Function waitTimerCheckAndWait(ByVal sendCommand As String) As Boolean

        Dim sDelay As String = ""

        'Check for wait flag
        If (sendCommand.Contains("<WAIT,") And sendCommand.Contains(">")) Then

            ' If the flag exists then try and parse the number
            sDelay = sendCommand.Replace("<WAIT,", "").Replace(">", "")

            'Now that we have the number parse it
            Dim waitValue As Integer = 0
            waitTimerElapsed = False

            ' Every ">" is stripped, so "<WAIT,3>" gives 3 and a 3000 ms timer. Any other text
            ' left in the string fails the parse and throws. Zero seconds do not wait; negative
            ' seconds make the Timer constructor throw ArgumentException, and values above
            ' 2,147,483 overflow the Integer multiplication.
            If Integer.TryParse(sDelay, waitValue) Then
                If waitValue = 0 Then Return True

                'Timer where elapsed time is in ms (waitValue is in seconds)
                waitTimer = New Timers.Timer(waitValue * 1000)

                ' With AutoReset off the timer fires once and then clears Enabled, which is
                ' one of the two conditions that end the loop in waitOnTimer.
                waitTimer.AutoReset = False

                'Start the timer
                waitTimer.Start()

                'Wait on the timer
                Return waitOnTimer()
            Else
                Throw New OUTException("ADB: Error: Failed to parse the Wait flag. Integer expected." & vbNewLine & _
                                       "Command: " & sendCommand & vbNewLine & _
                                       "Value: " & sDelay)
            End If

        End If

        ' False tells the caller that no wait flag was present and the command still has to be
        ' written.
        Return False

    End Function


    Public Shared Function SendSingleHCICommandStep(ByVal directMode As String, ByRef rCommand As cOutCommands, ByVal sendString As String, ByVal receiveString As String) As SEND_RESULT

        WriteToLog(vbNewLine & "SendSingleHCICommandStep: ")
        WriteToLog("rCommand: Name: " & rCommand.sCommandName & ", Command:" & rCommand.sCommandInHexStr & ", Response:" & rCommand.sCommandResponseInHex)
        WriteToLog(" Send: " & sendString)
        WriteToLog(" Receive: " & receiveString)

        Dim result As SEND_RESULT = SEND_RESULT.ERROR_UNKNOWN
        prepCommand(rCommand, sendString, receiveString)


        ' In direct mode the step only relaunches the target with the filled-in command as its
        ' argument, after clearing input and pausing 500 ms. The wait flag and WriteCommand
        ' are skipped.
        If directMode <> "" Then
            CommandLineInterface.clearInputBuffer()
            System.Threading.Thread.Sleep(500)

            CommandLineInterface.initialize(directMode, rCommand.sCommandInHexStr)
        Else
            WriteToLog("PreppedCommand: S,R: " & rCommand.sCommandInHexStr & ", " & rCommand.sCommandResponseInHex)

            ' Perform wait if command is <WAIT,DelayInSeconds> and nothing else will be done
            If (Not waitTimerCheckAndWait(rCommand.sCommandInHexStr)) Then

                Dim bSuccessfulWrite As Boolean

                ' An empty send string writes nothing, yet the response below is still read
                ' and checked.
                If (sendString.Length > 0) Then
                    bSuccessfulWrite = CommandLineInterface.WriteCommand(rCommand.sCommandInHexStr, False)

                    If (bSuccessfulWrite = False) Then
                        result = SEND_RESULT.ERROR_INPUT
                        Throw New EMMIException("ADB: ERROR: Send Command Failed")
                    End If
                End If
            Else
                result = SEND_RESULT.OK
            End If
        End If

        ' EXECUTION steps never read a response; after a fixed 5 s pause they report OK.
        If (rCommand.eCommandType = COMMAND_TYPE.EXECUTION) Then
            Threading.Thread.Sleep(5000)
            result = SEND_RESULT.OK
        Else
            result = SEND_RESULT.ERROR_UNKNOWN

            Dim wipedResponse As String = CommandLineInterface.ReadResponse(rCommand.sCommandResponseInHex)
            CommandLineInterface.sDebugModeLastReceived = wipedResponse

            WriteToLog("Response: " & wipedResponse)
            ' An empty receive string accepts any response, though the read still happens and
            ' is logged.
            If (receiveString.Length = 0) Then
                result = SEND_RESULT.OK
            Else
                WriteToLog("Command Type: " & rCommand.eCommandType.ToString)
                Select Case rCommand.eCommandType
                    ' QUERY and RESULTONLY pass when the expected text appears anywhere in the
                    ' response, not only on an exact match.
                    Case COMMAND_TYPE.QUERY
                        ' need to check saved rCommand result string to see if it match expectation
                        If wipedResponse.Contains(rCommand.sCommandResponseInHex) Then
                            result = SEND_RESULT.OK
                        Else
                            Throw New OUTException("ADB: Error: Failed to receive expected command response." & vbNewLine & _
                                                        "Command: " & Tree_Interface.convertToReadableCommandName(rCommand.sCommandName) & vbNewLine & _
                                                        "Command Type: " & rCommand.eCommandType.ToString & vbNewLine & _
                                                        "Sent: " & rCommand.sCommandInHexStr & vbNewLine & _
                                                        "Expected: " & rCommand.sCommandResponseInHex & vbNewLine & _
                                                        "Received: " & wipedResponse)
                        End If
                    Case COMMAND_TYPE.QUERYRESULTAPPENDED
                        ' compare pattern index with full command response to extract result
                        ' note: response in XML uses low byte and then high byte format
                        Try
                            Dim resultResponse As String = CommandLineInterface.checkFullCommandResponseAgainstTree(rCommand.sCommandResponseInHex, wipedResponse, CommandLineInterface.Endian.Little)
                            WriteToLog("resultResponse: " & resultResponse)
                            result = SEND_RESULT.OK
                            ' A result with "0x" has only that prefix removed, so its spaces
                            ' stay; any other result has its spaces removed.
                            If resultResponse.Contains("0x") Then ' if result contains "0x" the calling function is expecting it in hex format, so pass back hex
                                rCommand.sResultStringInHex = resultResponse.Replace("0x", "")
                            Else ' pass back hex
                                rCommand.sResultStringInHex = resultResponse.Replace(" ", "")
                            End If
                        Catch ex As GenericException
                            ' The placeholders are filled here so the rethrown message names
                            ' the command, the interface and the sent text.
                            Dim msg As String = ex.Message
                            msg = msg.Replace("<COMMANDNAME>", Tree_Interface.convertToReadableCommandName(rCommand.sCommandName))
                            msg = msg.Replace("<INTERFACE>", "ADB")
                            msg = msg.Replace("<SENT>", rCommand.sCommandInHexStr)
                            Throw New GenericException(msg)
                        End Try
                        ' Global variable to ForceWindowClosure is enabled => close ADB Shell Window
                        If gbADBForceWindowClosure Then
                            ' The shell is closed only after a successful extraction, because
                            ' the Catch above rethrows before this point.
                            CommandLineInterface.Uninitialize()
                        End If
                    Case COMMAND_TYPE.RESULTONLY
                        If wipedResponse.Contains(rCommand.sCommandResponseInHex) Then
                            result = SEND_RESULT.OK
                        Else
                            Throw New OUTException("ADB: Error: Failed to receive expected command response." & vbNewLine & _
                                                        "Command: " & rCommand.sCommandName & vbNewLine & _
                                                        "Command Type: " & rCommand.eCommandType.ToString & vbNewLine & _
                                                        "Sent: " & rCommand.sCommandInHexStr & vbNewLine & _
                                                        "Expected: " & rCommand.sCommandResponseInHex & vbNewLine & _
                                                        "Received: " & wipedResponse)
                        End If
                End Select
            End If
        End If

        Return result

    End Function

    Public Shared Function SendHCICommand(ByVal directMode As String, ByRef rCommand As cOutCommands) As SEND_RESULT
        Dim sendResult As SEND_RESULT = SEND_RESULT.ERROR_UNKNOWN
        Dim iPnt As Integer = 0

        'Handle saving commandInHexStr for the following loop
        Dim savedCommandInHexStr As String = rCommand.sCommandInHexStr

        ' Steps come from the ADB interface entry of the loaded tree and run in order. The
        ' first step that does not return OK ends the loop with that result. An empty step
        ' list returns ERROR_UNKNOWN.
        For Each cstep As cStep In Tree_Interface.tree.selectTree_Interface("ADB").selectInterfaceCommand(rCommand.sCommandName).stepList
            iPnt += 1

            'Default the result to error
            sendResult = SEND_RESULT.ERROR_UNKNOWN

            'Reset the rCommmand per each step value
            rCommand.sCommandInHexStr = savedCommandInHexStr

            'Send the current command
            Try
                ' GenericException text may hold a <STEP> placeholder, which is filled here
                ' with the 1-based step number. SendSingleHCICommandStep has already filled
                ' <COMMANDNAME>, <INTERFACE> and <SENT>.
                sendResult = SendSingleHCICommandStep(directMode, rCommand, cstep.sSend, cstep.sReceive)
            Catch ex As GenericException
                Throw New OUTException(ex.Message.Replace("<STEP>", iPnt))
            Catch ex As Exception
                Throw ex
            End Try

            ' Handle Error
            If (sendResult <> SEND_RESULT.OK) Then
                Return sendResult
            End If

        Next

        Return sendResult

    End Function

    Private Shared Sub checkResponse(ByVal buffer As String, ByVal Command As cOutCommands)
        '' examples of vaild out response:
        '' response for reset: --- HCI Command: Reset (0x03|0x0003) ---datemarked
        '' Status: Command completed successfully
        '' within all out responses, we need to check error code (example above error code is byte 7 value "0") for FAILURE
        '' we SHOULD have some way to have the command assigned a valid return code to expect
        '' for now, we will default expected return code of 0

        If (buffer.Length >= 8) Then
            ' The eighth character is taken as a one-digit status, with "0" meaning success.
            ' Answering Yes to the system-modal prompt lets the test go on with the bad
            ' response.
            If (buffer.Chars(7) <> "0") Then
                If (MsgBox("ADB: " & Command.sCommandName & ": Sent: " & Command.sCommandInHexStr & vbNewLine & _
                           "Error: Invalid response from OUT received: " & buffer & vbNewLine & "Do you wish to continue running the test?", MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, "System Software - Bluetooth RF") = MsgBoxResult.No) Then
                    ' The character is read as one hex digit, so "A" reports error code 10.
                    Throw New TestCaseException("ADB: Invalid response from OUT: Error Code " & Convert.ToInt32(buffer.Chars(7), 16).ToString & " - Received: " & buffer)
                End If
            End If
        Else
            ' A buffer shorter than 8 characters cannot hold the status digit.
            If (MsgBox("ADB: " & Command.sCommandName & ": Sent: " & Command.sCommandInHexStr & vbNewLine & _
                       "Error: Invalid response from OUT could not be parsed: " & buffer & vbNewLine & "Do you wish to continue running the test?", MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, "System Software - Bluetooth RF") = MsgBoxResult.No) Then
                Throw New TestCaseException("ADB: Invalid response from OUT could not be parsed - Received: " & buffer)
            End If
        End If

    End Sub

    Private Shared Function readOutBufferAndResponse(ByVal _rCommand As cOutCommands) As String

        ' The command built by getStringBasedOnCommandName is written before any reading
        ' starts.
        Dim bWCresult As Boolean = CommandLineInterface.WriteCommand(getStringBasedOnCommandName(_rCommand), True)

        Dim buffer As String = ""

        Dim index As Integer = -1
        Dim found As Boolean = False

        ' for pending command examples, find response as in ADB shell response is as follows
        ' example: HCI CMD command. PacketTypes = Classic => CPHCA => we need to dtermine if we are expecting a classic
        ' example: HCI CMD command. PacketTypes = LE => LRUOK => we need to determine if we are expecting a LE
        ' so the response we want for LE Tx test is as follows: cmd 8 1e X X X --- Next Line is the response we want as this
        ' is where the evebnt triggers.
        ' HCI Event: 0x0e plen 4 --- datemarked
        '   08 1e 00 00 --- datemarked
        ' Will display 0E as you can see below then 08 means we need to watch 08 1e X X X OUT REsponse

        'Stategy go through the buffer.
        'search if we get the 08 1e event. 
        'if the packet type we expect it. Remember we can still send this command so long as we get the event in 
        'Some cases we don't get events as a result of sending a command as per assembly.xml
        'Therefore we will need to ask the ressults via a query. This does not occur here. 
        'If the command is not LE TESTEND we can just bail when we get the 0x0E regardless if we expected a match or not.

        While (found = False)

            ' Each pass reads what the tool has written since; a pass that gets nothing within the
            ' tool's timeout ends the wait.
            Dim received As String = CommandLineInterface.ReadResponse("")
            If received = "" Then Exit While
            buffer &= received

            'Debug
            WriteToLog("Stage 2 ADB: Receive Response: " & buffer)

            If (index = -1) Then
                index = buffer.IndexOf("HCI Event:")
            Else
                '' if rCommand response contains 0E then we expect a 0E to show up in ADB shell response
                '' else we take the first HCI event
                If (_rCommand.sCommandResponseInHex.Contains("0E")) Then
                    If (buffer.IndexOf("0E") <> -1) Then
                        found = True
                    End If
                Else
                    found = True
                End If
            End If
        End While


        ' There are four slots, pattern ids 0 to 3. Lines after the fourth following the event
        ' are not stored.
        Dim stBuffer(3) As String ' make sure the array size is same as pattern index, can increase it if necessary
        ' Everything before the first "HCI Event:" is dropped so that line counting starts at
        ' the event.
        buffer = buffer.Substring(index, (buffer.Length - index))

        index = 0
        Dim indexResp As Integer = 0
        Dim line As String
        Dim response As Integer = 0

        Dim expectedCommand As Boolean = False
        WriteToLog("Stage 3 ADB: " & buffer)

        For Each line In buffer.Split(vbCr)

            ' fill up Response based on pattern array
            ' Note: it is for checking result from query only, not for expect-response
            ' contains respond according to pattern
            'If we're looking at a command prompt for a command we do not expect 
            If ((expectedCommand = False)) Then
                index = index + 1
            Else
                Dim patternIndex As Integer = indexResp - index
                If (patternIndex < 4) Then ' limited to 4 pattern index based on stBuffer
                    stBuffer(patternIndex) = line
                End If
            End If
            indexResp = indexResp + 1

            Select Case (response)
                Case 0  '' we are looking at the HCI Event:

                    If (line.Contains("HCI Event:")) Then 'we are now at the result of our command.
                        WriteToLog("Found HCI Event: " & line)
                        expectedCommand = True
                        stBuffer(0) = line ' found HCI Event: Pattern ID = 0
                        response = 1 ' now look for event and status information
                    End If

                Case 1 '' we are looking at the Event and Status:
                    WriteToLog(" Found: " & line)
                    stBuffer(1) = line ' found Event and Status: pattern id = 1
                    response = 2
                Case 2
                    WriteToLog(" Found: " & line)
                    stBuffer(2) = line ' found Command Completed: pattern id = 2
                    response = 3
                Case 3
                    WriteToLog(" Found: " & line)
                    stBuffer(3) = line ' pattern id = 3
                    response = 4
                Case Else

            End Select
        Next

        ' Result may comes with command response earlier, check all our response again
        Dim stLine As String
        ' A slot containing "0E" wins over the default slot 2. Slots are checked in order from
        ' 0 to 3; a slot no line reached stays Nothing and is passed over.
        For Each stLine In stBuffer
            WriteToLog("Response Check: for 0E: " & stLine)
            If (stLine IsNot Nothing AndAlso stLine.Contains("0E")) Then
                ' since above response comes with "0x" string for hex keyword => need to remove the space too
                Return stLine.Replace(" ", "")
            End If
        Next

        ' for Query result and result only, result byte are in 3rd pattern index
        Return stBuffer(2).Replace(" ", "") ' remove the space to fit in expected response

    End Function

    ''' <summary>
    ''' Compare 2 hex string and check if out of bound characters are found in the expected response string
    ''' </summary>
    ''' <param name="hexst1"></param>
    ''' <param name="hexst2"></param>
    ''' <returns></returns>
    ''' <remarks>compare 2 hex string and check if out of bound characters are found in the expected response string</remarks>
    Private Shared Function IfHexStringRespondsAreAcceptable(ByVal hexst1 As String, ByVal hexst2 As String) As Boolean
        Dim output As Boolean = True ' assume that they are a match until observation of oddity

        ' The lengths must match exactly, and an "X" in either string matches any character at
        ' that position. The compare is case sensitive, so "0E0X" accepts "0E01" but "0e01"
        ' fails against "0E01".
        If hexst1.Length = hexst2.Length Then
            For i As Integer = 0 To (hexst1.Length - 1)
                ' out of bound character check on either strings
                If (hexst1.Chars(i) = "X") Or (hexst2.Chars(i) = "X") Then
                    Continue For
                End If

                If (hexst1.Chars(i) <> hexst2.Chars(i)) Then ' compare each character in order
                    output = False
                    Exit For
                End If
            Next
        Else ' hex string is not same length
            output = False
        End If

        Return output
    End Function

    Private Shared Function GetFullCommandRespond(ByRef rCommand As cOutCommands) As Boolean

        Dim retBool As Boolean = False

        Try
            Dim result As String = readOutBufferAndResponse(rCommand)

            checkResponse(result, rCommand)

            '' normally we should have 3 pattern
            '' need another parse method specifically for pattern for result provided index for query result here
            '' and the index is after the "Command Complete. command_id: HCI opcode..." , result high byte, result low byte 
            If (result.Length >= 12) Then
                ' The last two bytes are swapped from low-high to high-low order, so a result
                ' ending "A1B2" stores "B2A1". A result under 12 characters leaves
                ' sResultStringInHex unchanged and returns False.
                rCommand.sResultStringInHex = result.Substring(result.Length - 2, 2) & result.Substring(result.Length - 4, 2)
                retBool = True
            End If
        Catch ex As Exception


            ' Any failure, including the TestCaseException from checkResponse, is rethrown as
            ' a TestCaseException that carries the inner message.
            Throw New TestCaseException("OUT: ERROR: Getting OUT's HCI response: failed.[" & ex.Message & "]" & vbNewLine & vbNewLine & "Command:  " & rCommand.sCommandName)
        End Try

        Return retBool

    End Function
    Public Shared Function CheckQueryResponse(ByVal checkstr As String, ByVal sCommandName As String, ByVal sCommandInHexStr As String, ByVal eControlHardware As CONTROL_HARDWARE) As Boolean
        Dim Compared As Boolean = False
        Dim bufARead As Integer

        bufARead = HexStringToByteArray(checkstr).Length

        Dim CurrentBufferIn As String = "[Empty]"
        Try
        Catch ex As Exception
            Dim errString As String = vbNewLine & "Command:  " & sCommandName
            errString = errString & vbNewLine & "Sent:     " & sCommandInHexStr
            errString = errString & vbNewLine & "Expected: " & checkstr
            errString = errString & vbNewLine & "Received: " & CurrentBufferIn
            Throw New Exception("OUT: ERROR: Getting OUT's HCI response: failed.[" & ex.Message & "]" & vbNewLine & errString)
        End Try
        Return Compared
    End Function
    Private Shared Function ByteArrayToHexString(ByRef ar() As Byte) As String
        Dim result As String
        Dim counter As Short

        ' An empty array gives vbNullString, not "0x"; the bytes &H0A, &HFF give "0x0AFF".
        If ar.Length = 0 Then ByteArrayToHexString = vbNullString : Exit Function

        result = "0x"
        For counter = 0 To ar.Length - 1
            result = result & ar(counter).ToString("X2")
        Next counter
        Return result
    End Function
    Public Shared Function GetQueryResult(ByRef resultstr As String) As Boolean
        Dim Compared As Boolean = False
        Dim bufARead As Integer

        bufARead = HexStringToByteArray(resultstr).Length

        Try
        Catch ex As Exception
            Throw New Exception("Query Result error  - time out ")
        End Try
        Return Compared

    End Function


    Public Shared Function Initialize(ByVal sConfigFile As String) As String

        Dim config As CommandInterface
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(CommandInterface))
        Dim fs As New FileStream(sConfigFile, FileMode.Open)

        Try
            config = CType(serializer.Deserialize(fs), CommandInterface)
        Finally
            fs.Close()
        End Try

        Try
            ' Equals is case sensitive, so only "DIRECT" in upper case selects direct mode.
            ' That mode returns the launch file path and skips the connection check below;
            ' every other path returns "".
            If (config.Arguments.Equals("DIRECT")) Then
                If IO.File.Exists(config.FileName) Then
                    Return config.FileName
                Else
                    Throw New System.Exception("Unable to locate target launch file: " & config.FileName)
                End If
            Else
                If CommandLineInterface.initialize(config.FileName, config.Arguments, config.Timeout) Then
                    ' This runs only when the shell started. The config file is truncated and
                    ' rewritten from the deserialized object.
                    fs = New FileStream(sConfigFile, FileMode.Truncate, FileAccess.ReadWrite, FileShare.Delete)
                    serializer.Serialize(fs, config)
                    fs.Close()
                End If
            End If

            ' Added check for ADB connection error. This is for X-plore phone which uses ADB to control.
            Dim bufferLine As String = CommandLineInterface.ReadResponse("")
            ' Both sides are upper-cased, so the match ignores case. bADBLoaded is set only
            ' when neither text appears.
            If bufferLine.ToUpper.Contains("device not found".ToUpper) = True Or bufferLine.ToUpper.Contains("error:".ToUpper) = True Then
                Throw New OUTException("ADB: Error: Failed to connect to OUT. Key error messages are present in launch response. Please ensure the device is connected and accessible through the current launch settings." & vbNewLine & vbNewLine & _
                                        "Received: " & bufferLine & vbNewLine & _
                                        "Launch location: " & config.FileName & " " & config.Arguments)

            Else
                'This is the key flag meaning = OUT connection initiated and intact
                CommandLineInterface.bADBLoaded = True
            End If

            Return ""

        Catch ex As OUTException
            Throw ex
        Catch ex As GenericException
            Dim msg As String = ex.Message
            msg = msg.Replace("<INTERFACE>", "ADB")
            Throw New OUTException(msg)
        Catch ex As System.Exception
            ' The dialog blocks until it is dismissed, and only then does the exception go on.
            MessageBox.Show("Failed to launch target Command Line Interface program: " & config.FileName & " " & config.Arguments, "Failed to Launch", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Throw ex
        End Try

    End Function

    Public Shared Sub Uninitialize()

        CommandLineInterface.Uninitialize()

        ' Sleep(0) gives up the rest of the time slice to other ready threads.
        System.Threading.Thread.Sleep(0)

    End Sub


    Public Shared Sub WriteToLog(ByVal _string As String)

        Dim path As String = gsStartPath & "\ADB_Console.Log"

        If File.Exists(path) Then
            Dim fi As FileInfo = New FileInfo(path)
            ' The limit is 5 × 2^20 bytes per unit of gdErrorLogFileSizeInMegabyte; with a
            ' value of 2, the log is deleted once it passes 10,485,760 bytes. The whole file
            ' goes, and the next line starts a new one.
            If (fi.Length > 5 * 2 ^ 20 * gdErrorLogFileSizeInMegabyte) Then File.Delete(path)
        End If
        ' The file is opened for append and closed on every call, so each line is flushed and
        ' the file released before the next call.
        Dim writer As StreamWriter = New StreamWriter(path, True)

        If _string Is Nothing Then
            ' A Nothing argument is logged as the word NOTHING rather than as an empty line.
            writer.WriteLine("NOTHING")
        Else
            writer.WriteLine(_string)
        End If
        writer.Close()
    End Sub

#End Region

End Class
