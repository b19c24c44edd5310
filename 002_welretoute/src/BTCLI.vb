' Drives a command-line test program: it turns command steps defined in a tree into text lines,
' writes them through CommandLineInterface, reads the replies and checks them against expected
' responses. SendHCICommand looks up the step list for a command under the BTCLI interface and
' runs each step through SendSingleHCICommandStep. That method calls prepCommand to fill <F>, <L>
' and <P> placeholders from the command's hex string, then either performs a <WAIT,n> pause or
' writes the command, and finally reads and validates the reply by command type.
' Initialize(sConfigFile) starts the program from an XML config file and sets
' CommandLineInterface.bBTCLILoaded. Failures surface as exceptions whose message placeholders are
' filled in on the way up the call chain.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Timers
Imports System.Windows.Forms
Public Class encryptionTest
    ''' <summary>
    ''' Values run None = 1, Test = 2, Full = 3, because members after None count up from it; the
    ''' enum is stored as a Byte.
    ''' </summary>
    Public Enum EncryptionType As Byte
        None = 1
        Test
        Full
    End Enum
    Public Shared Function Encrypted() As EncryptionType
        Dim temp As Integer = WupiEngine.Wupi.QueryInfo(0, 6)
        ' Only 0 and 10 are singled out; every other value returned by QueryInfo(0, 6), including
        ' negative ones, falls through to Full.
        If temp = 0 Then
            'STATUS_NOT_ENCRYPTED
            Return EncryptionType.None
        ElseIf temp = 10 Then
            'STATUS_KEY_TESTER
            Return EncryptionType.Test
        End If
        'STATUS_ENCRYPTED
        Return EncryptionType.Full
    End Function
End Class

''' <summary>
''' A static wrapper whose wait state lives in shared fields, so every caller works with the same
''' wait timer.
''' </summary>
Public Class BTCLI
    ''' <summary>
    ''' Replaced by waitTimerCheckAndWait on each &lt;WAIT,n&gt; step and polled by waitOnTimer.
    ''' </summary>
    Private Shared waitTimer As System.Timers.Timer
    ''' <summary>
    ''' Set by OnTimedEvent or by waitOnTimer on exit, and reset to False before each new wait.
    ''' </summary>
    Private Shared waitTimerElapsed As Boolean = False

    ''' <summary>
    ''' Maps a command name to the fixed text the program expects; both reset names give "r". For
    ''' LE_TxTest the last six hex characters of sCommandInHexStr carry frequency, length and
    ''' payload, e.g. an ending of 132503 gives "lett 19 37 prbs15". Unknown names raise
    ''' TestCaseException.
    ''' </summary>
    Private Shared Function writeStringBasedOnCommandName(ByVal command As cOutCommands) As String
        Select Case command.sCommandName
            Case gs_CommandName_Classic_Reset
                Return "r"
            Case gs_CommandName_Classic_SEF
                Return "sef connection_setup all auto_accept"
            Case gs_CommandName_Classic_WSE
                Return "wse inquiry_page"
            Case gs_CommandName_Classic_EDUTM
                Return "edutm"
            Case gs_CommandName_LE_Reset
                Return "r"
            Case gs_CommandName_LE_TxTest
                ' Strictly more than six characters are required, so a string holding exactly the
                ' three parameter bytes is rejected.
                If command.sCommandInHexStr.Length > 6 Then
                    Return "lett " & ConvertFrequency(command.sCommandInHexStr.Substring(command.sCommandInHexStr.Length - 6, 2)) & " " & _
                        Convert.ToInt32(command.sCommandInHexStr.Substring(command.sCommandInHexStr.Length - 4, 2), 16) & " " & _
                        ConvertPayload(command.sCommandInHexStr.Substring(command.sCommandInHexStr.Length - 2, 2))
                Else
                    Throw New TestCaseException("BTCLI: Test command parameters not appended: " & command.sCommandName)
                End If
            Case gs_CommandName_LE_RxTest
                ' Uses only the last two hex characters, e.g. an ending of 27 gives "lert 39".
                Return "lert " & ConvertFrequency(command.sCommandInHexStr.Substring(command.sCommandInHexStr.Length - 2, 2))
            Case gs_CommandName_LE_TestEnd
                Return "lete"
            Case Else
                Throw New TestCaseException("BTCLI: Command not supported: " & command.sCommandName)
        End Select
    End Function

    ''' <summary>
    ''' Turns a two-character hex field into its decimal text, e.g. "27" becomes "39"; non-hex input
    ''' makes Convert.ToInt32 throw FormatException.
    ''' </summary>
    Private Shared Function ConvertFrequency(ByVal commandPortion As String) As String
        Return (Convert.ToInt32(commandPortion, 16)).ToString
    End Function

    ''' <summary>
    ''' Maps the payload code to the program's pattern keyword. Codes are matched as exact strings,
    ''' so anything outside 00 to 07 falls back to prbs9, the same as 00.
    ''' </summary>
    Private Shared Function ConvertPayload(ByVal commandPortion As String) As String
        Select Case commandPortion
            Case "00"
                Return "prbs9"
            Case "01"
                Return "altnib1"
            Case "02"
                Return "altbit1"
            Case "03"
                Return "prbs15"
            Case "04"
                Return "all1"
            Case "05"
                Return "all0"
            Case "06"
                Return "altnib0"
            Case "07"
                Return "altbit0"
            Case Else
                Return "prbs9"
        End Select
    End Function

    ''' <summary>
    ''' Fills placeholders in a step's send template from the trailing hex bytes of the command: F,
    ''' L and P are the third-last, second-last and last byte. &lt;X,H&gt; keeps the hex text, while
    ''' &lt;X&gt; and &lt;X,D&gt; give the decimal value. Example: parameters ending 0A2501 turn
    ''' "lett &lt;F&gt; &lt;L,H&gt; &lt;P,D&gt;" into "lett 10 25 1". Templates without
    ''' placeholders, other command names, and TxTest parameters shorter than six characters return
    ''' the template unchanged.
    ''' </summary>
    Private Shared Function ReplaceKnownCommandFlags(ByVal commandName As String, ByVal CommandWithParams As String, ByVal sendString As String) As String
        Dim param1 As String = ""
        Dim param2 As String = ""
        Dim param3 As String = ""
        Dim param4 As String = ""
        Dim param5 As String = ""
        Dim param6 As String = ""
        Select Case commandName
            Case gs_CommandName_LE_TxTest
                If CommandWithParams.Length >= 6 Then
                    If sendString.Contains("<F,H>") = True Or sendString.Contains("<L,H>") = True Or sendString.Contains("<P,H>") = True Or _
                                                sendString.Contains("<F,D>") = True Or sendString.Contains("<L,D>") = True Or sendString.Contains("<P,D>") = True Or _
                                                sendString.Contains("<F>") = True Or sendString.Contains("<L>") = True Or sendString.Contains("<P>") = True Then
                        'substring from CommandWithParams that = <F> and replace with requested value
                        param1 = CommandWithParams.Substring(CommandWithParams.Length - 6, 2)
                        param2 = (Convert.ToInt32(param1, 16)).ToString
                        param3 = CommandWithParams.Substring(CommandWithParams.Length - 4, 2)
                        param4 = (Convert.ToInt32(param3, 16)).ToString
                        param5 = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
                        param6 = (Convert.ToInt32(param5, 16)).ToString
                        sendString = sendString.Replace("<F,H>", param1).Replace("<L,H>", param3).Replace("<P,H>", param5)
                        sendString = sendString.Replace("<F>", param2).Replace("<L>", param4).Replace("<P>", param6)
                        sendString = sendString.Replace("<F,D>", param2).Replace("<L,D>", param4).Replace("<P,D>", param6)
                    Else
                        Return sendString
                    End If
                End If
            ' RxTest carries only a frequency byte, taken from the last two characters.
            Case gs_CommandName_LE_RxTest
                If sendString.Contains("<F,H>") = True Or sendString.Contains("<F,D>") = True Or sendString.Contains("<F>") = True Then
                    'substring from CommandWithParams that = <F> and replace with requested value
                    param1 = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
                    param2 = (Convert.ToInt32(param1, 16)).ToString
                    sendString = sendString.Replace("<F,H>", param1)
                    sendString = sendString.Replace("<F>", param2)
                    sendString = sendString.Replace("<F,D>", param2)
                    Return sendString
                End If
        End Select
        Return sendString
    End Function

    ''' <summary>
    ''' Rewrites sCommandInHexStr in place with the filled send template, so after this call it
    ''' holds the text to send rather than the parameter bytes; SendHCICommand restores the original
    ''' before each step for that reason. The expected reply becomes receiveCommand, reduced by
    ''' wipeForQueryOnly except for QUERYRESULTAPPENDED, whose full template is later matched by
    ''' checkFullCommandResponseAgainstTree.
    ''' </summary>
    Public Shared Sub prepCommand(ByRef rCommand As cOutCommands, ByVal sendCommand As String, ByVal receiveCommand As String)
        rCommand.sCommandInHexStr = ReplaceKnownCommandFlags(rCommand.sCommandName, rCommand.sCommandInHexStr, sendCommand)
        rCommand.sCommandResponseInHex = receiveCommand
        'strip command down to only it's response.
        If rCommand.eCommandType <> COMMAND_TYPE.QUERYRESULTAPPENDED Then
            rCommand.sCommandResponseInHex = CommandLineInterface.wipeForQueryOnly(receiveCommand)
        End If
    End Sub
    ''' <summary>
    ''' Blocks the calling thread, polling once a second until the flag is set or the one-shot timer
    ''' disables itself. With AutoReset False, Enabled turns False after the single Elapsed, so the
    ''' loop ends even without the flag. The wait is therefore rounded up to the next one-second
    ''' poll. Always returns True.
    ''' </summary>
    Private Shared Function waitOnTimer() As Boolean
        Do While (waitTimerElapsed = False And waitTimer.Enabled = True)
            System.Threading.Thread.Sleep(1000)
        Loop
        ' Leaves the timer stopped and the flag set, so a later check sees a finished wait.
        waitTimer.Enabled = False
        waitTimerElapsed = True
        Return True
    End Function

    ''' <summary>
    ''' Has the Elapsed handler signature and only sets the shared flag that waitOnTimer polls.
    ''' </summary>
    Private Shared Sub OnTimedEvent(ByVal source As Object, ByVal e As ElapsedEventArgs)
        waitTimerElapsed = True
    End Sub
    ''' <summary>
    ''' Recognizes send text of the form &lt;WAIT,n&gt;, with n in seconds, waits that long and
    ''' returns True. Text lacking "&lt;WAIT," or "&gt;" returns False at once, so the caller sends
    ''' it instead. Every "&lt;WAIT," and "&gt;" is stripped before parsing, so extra text around
    ''' the flag fails Integer.TryParse and raises OUTException; e.g. "&lt;WAIT,3&gt;" waits 3
    ''' seconds and "&lt;WAIT,x&gt;" throws.
    ''' </summary>
    Private Shared Function waitTimerCheckAndWait(ByVal sendCommand As String) As Boolean
        Dim waitparse As String = ""
        If sendCommand.Contains("<WAIT,") = True And sendCommand.Contains(">") Then
            waitparse = sendCommand.Replace("<WAIT,", "").Replace(">", "")
            Dim waitTime As Integer = 0
            'reset waitTimerElapsed
            waitTimerElapsed = False

            If Integer.TryParse(waitparse, waitTime) Then
                ' Zero seconds do not wait; negative seconds make the Timer constructor throw.
                If waitTime = 0 Then Return True
                ' The interval is in milliseconds, n seconds times 1000, e.g. 3 becomes 3000.
                waitTimer = New System.Timers.Timer(waitTime * 1000)
                waitTimer.AutoReset = False
                waitTimer.Start()
                Return waitOnTimer()
            Else
                Throw New OUTException("BTCLI: Error: Failed to parse the Wait flag command. Integer expected." & vbCrLf & "Command: " & sendCommand & vbCrLf & "Value: " & waitparse)
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs one step. prepCommand fills the template; then a &lt;WAIT,n&gt; step pauses instead of
    ''' writing, an empty send text writes nothing, and anything else is written with WriteCommand,
    ''' where a False result raises EMMIException. EXECUTION commands return OK without reading.
    ''' Other types read a reply; with an empty receive template the reply is not checked and the
    ''' result is OK. Types other than the three handled below keep ERROR_UNKNOWN.
    ''' </summary>
    Public Shared Function SendSingleHCICommandStep(ByRef rCommand As cOutCommands, ByVal sendCommand As String, ByVal receiveCommand As String) As SEND_RESULT
        Dim retVal As SEND_RESULT = SEND_RESULT.ERROR_UNKNOWN
        Dim response As String = ""
        Dim bSendCommand As Boolean = True


        prepCommand(rCommand, sendCommand, receiveCommand)

        'Check if a wait command was received and execute it.
        If waitTimerCheckAndWait(rCommand.sCommandInHexStr) = True Then
            retVal = SEND_RESULT.OK
        Else
            'Nope, not in wait mode. Proceed as normal
            If sendCommand.Length > 0 Then
                bSendCommand = CommandLineInterface.WriteCommand(rCommand.sCommandInHexStr, False)
                If bSendCommand = False Then
                    retVal = SEND_RESULT.ERROR_INPUT
                    Throw New EMMIException("BTCLI: ERROR: Send Command Failed")
                End If
            End If
        End If
        'If we don't need to read, return now.
        If rCommand.eCommandType = COMMAND_TYPE.EXECUTION Then
            Return SEND_RESULT.OK
        Else
            retVal = SEND_RESULT.ERROR_UNKNOWN
            ' The last reply is kept in sDebugModeLastReceived whatever the outcome of the checks.
            response = CommandLineInterface.ReadResponse(rCommand.sCommandResponseInHex)
            CommandLineInterface.sDebugModeLastReceived = response
            If receiveCommand.Length <> 0 Then
                Dim tempResult As String
                Select Case rCommand.eCommandType
                    Case COMMAND_TYPE.QUERY
                        ' QUERY and RESULTONLY pass when the expected text occurs anywhere in the
                        ' reply, not only when it equals the reply.
                        If response.Contains(rCommand.sCommandResponseInHex) Then
                            retVal = SEND_RESULT.OK
                        Else
                            Throw New OUTException("BTCLI: Error: Failed to receive expected command response." & vbCrLf & _
                                                   "Command: " & Tree_Interface.convertToReadableCommandName(rCommand.sCommandName) & vbCrLf & _
                                                   "Command Type: " & rCommand.eCommandType.ToString & vbCrLf & _
                                                   "Sent: " & rCommand.sCommandInHexStr & vbCrLf & _
                                                   "Expected: " & rCommand.sCommandResponseInHex & vbCrLf & _
                                                   "Received: " & response)
                        End If
                    Case COMMAND_TYPE.QUERYRESULTAPPENDED
                        ' An empty reply fails here, before the tree check.
                        If response.Length = 0 Then
                            Throw New OUTException("BTCLI: Error: Failed to receive expected command response." & vbCrLf & _
                                                   "Command: " & Tree_Interface.convertToReadableCommandName(rCommand.sCommandName) & vbCrLf & _
                                                   "Command Type: " & rCommand.eCommandType.ToString & vbCrLf & _
                                                   "Sent: " & rCommand.sCommandInHexStr & vbCrLf & _
                                                   "Expected: " & rCommand.sCommandResponseInHex & vbCrLf & _
                                                   "Received: " & response)
                        Else
                            Try
                                'attempt to check entire string against tree...
                                tempResult = CommandLineInterface.checkFullCommandResponseAgainstTree(rCommand.sCommandResponseInHex, response, CommandLineInterface.Endian.Big)
                                retVal = SEND_RESULT.OK
                                ' A result that still holds 0x markers loses only those markers,
                                ' e.g. "0x1234" becomes "1234". Otherwise spaces are removed, e.g.
                                ' "12 34" becomes "1234". A result with both keeps its spaces.
                                If tempResult.Contains("0x") Then
                                    'Still has the 0x marker and will be removed. Check for and remove it here, then store the result
                                    rCommand.sResultStringInHex = tempResult.Replace("0x", "")
                                Else
                                    rCommand.sResultStringInHex = tempResult.Replace(" ", "")
                                End If

                            Catch ex As GenericException
                                ' The tree check's message is a template: the command name,
                                ' interface and sent text are filled here, and <STEP> is left for
                                ' SendHCICommand, which knows the step number.
                                Dim msg As String = ex.Message
                                msg = msg.Replace("<COMMANDNAME>", Tree_Interface.convertToReadableCommandName(rCommand.sCommandName))
                                msg = msg.Replace("<INTERFACE>", "BTCLI")
                                msg = msg.Replace("<SENT>", rCommand.sCommandInHexStr)
                                Throw New GenericException(msg)
                            End Try
                        End If
                    Case COMMAND_TYPE.RESULTONLY
                        If response.Contains(rCommand.sCommandResponseInHex) Then
                            retVal = SEND_RESULT.OK
                        Else
                            ' Unlike the other two cases, this message shows the raw command name
                            ' rather than the readable form.
                            Throw New OUTException("BTCLI: Error: Failed to receive expected command response." & vbCrLf & _
                                                   "Command: " & rCommand.sCommandName & vbCrLf & _
                                                   "Command Type: " & rCommand.eCommandType.ToString & vbCrLf & _
                                                   "Sent: " & rCommand.sCommandInHexStr & vbCrLf & _
                                                   "Expected: " & rCommand.sCommandResponseInHex & vbCrLf & _
                                                   "Received: " & response)
                        End If
                End Select
            Else
                retVal = SEND_RESULT.OK
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Runs, in order, every step that the tree lists for this command under the BTCLI interface.
    ''' It stops at the first step whose result is not OK and returns that result. With no steps the
    ''' result stays ERROR_UNKNOWN. A GenericException from a step gets its &lt;STEP&gt; placeholder
    ''' set to the 1-based step number and is rethrown as OUTException; other exceptions pass
    ''' through.
    ''' </summary>
    Public Shared Function SendHCICommand(ByRef rCommand As cOutCommands) As SEND_RESULT
        Dim retVal As SEND_RESULT = SEND_RESULT.ERROR_UNKNOWN

        Dim stepCount As Integer = 0
        Dim originalCommandInHexString As String = rCommand.sCommandInHexStr
        For Each cstep As cStep In Tree_Interface.tree.selectTree_Interface("BTCLI").selectInterfaceCommand(rCommand.sCommandName).stepList
            stepCount += 1

            retVal = SEND_RESULT.ERROR_UNKNOWN
            ' prepCommand overwrites sCommandInHexStr with the filled template, so each step must
            ' start again from the original parameter bytes; without this, step 2 would take its
            ' placeholders from step 1's send text.
            rCommand.sCommandInHexStr = originalCommandInHexString
            Try
                retVal = SendSingleHCICommandStep(rCommand, cstep.sSend, cstep.sReceive)
            Catch ex As GenericException
                Dim msg As String = ex.Message
                msg = msg.Replace("<STEP>", stepCount)
                Throw New OUTException(msg)
            Catch ex2 As Exception
                Throw ex2
            End Try
            If retVal <> SEND_RESULT.OK Then
                Return retVal

            End If
        Next
        Return retVal
    End Function


    ''' <summary>
    ''' Compares two strings character by character, where an uppercase X on either side matches
    ''' anything, and the lengths must be equal. "12X4" vs "1234" is True, "12X4" vs "1334" is False
    ''' and "123" vs "1234" is False. The comparison is case-sensitive, so "a" and "A" differ, and
    ''' two empty strings match.
    ''' </summary>
    Private Shared Function IfHexStringRespondsAreAcceptable(ByVal hexst1 As String, ByVal hexst2 As String) As Boolean
        ' Compare two hex strings
        ' String can contain "X" to indicates that it is not matter 

        Dim iLen1, iLen2, iPos As Integer
        Dim bResult As Boolean

        bResult = True

        iLen1 = hexst1.Length
        iLen2 = hexst2.Length


        If iLen1 = iLen2 Then
            For iPos = 0 To iLen1 - 1
                If hexst1(iPos) = "X" Or hexst2(iPos) = "X" Then
                    ' no matter what the character in X position
                    Continue For
                Else
                    If hexst1(iPos) <> hexst2(iPos) Then
                        bResult = False
                        Exit For
                    End If
                End If


            Next
        Else
            bResult = False
        End If

        Return (bResult)
    End Function


    ''' <summary>
    ''' Example: a reply containing "num_packets:0x0003" yields "0003". The 18-character minimum
    ''' equals the 14-character marker plus four digits. A marker with fewer than four characters
    ''' after it makes Substring throw. That error, and the failure thrown inside the Try, are both
    ''' caught by the same handler and rewrapped, so their text appears in brackets. Returns True or
    ''' throws.
    ''' </summary>
    Private Shared Function GetFullCommandRespond(ByRef rCommand As cOutCommands) As Boolean
        Dim response As String
        Dim bResult As Boolean
        bResult = False


        Try
            response = CommandLineInterface.ReadResponse("")

            Console.WriteLine("Response: " & response)

            ' Takes the four hex characters after "num_packets:0x" as the result; a response
            ' without that marker fails.
            If response.Length >= 18 And response.Contains("num_packets:0x") Then
                ' Format & Flags: ACL
                ' handle:         0x1234
                ' connection:     HCI connection
                ' stat:           success
                ' num_packets:    0x0000
                rCommand.sResultStringInHex = response.Substring(response.IndexOf("num_packets:0x") + "num_packets:0x".Length, 4)
                bResult = True
            Else
                Throw New TestCaseException("OUT: ERROR: Getting OUT's HCI response: failed." & vbCrLf & _
                                            " Command: " & rCommand.sCommandName & vbCrLf & _
                                            "Received: " & response & vbCrLf)
            End If
        Catch ex As Exception
            Throw New TestCaseException("OUT: ERROR: Getting OUT's HCI response: failed." & "[" & ex.Message & "]" & vbCrLf & "Command:  " & rCommand.sCommandName & vbCrLf)

        End Try

        Return (bResult)
    End Function

    ''' <summary>
    ''' Takes the expected hex string, the command name, the sent text and a hardware selector. The
    ''' error text it builds lists them under Command, Sent, Expected and Received, with Received
    ''' preset to [Empty].
    ''' </summary>
    Public Shared Function CheckQueryResponse(ByVal checkstr As String, ByVal sCommandName As String, ByVal sCommandInHexStr As String, ByVal eControlHardware As CONTROL_HARDWARE) As Boolean

        Dim response As String
        Dim iCount As Integer = 0
        Dim bResult As Boolean = False

        iCount = ute.HexStringToByteArray(checkstr).Length


        response = "[Empty]"

        Try
        Catch ex As Exception
            Dim ComStr As String
            ComStr = vbCrLf & "Command:  " & sCommandName
            ComStr += vbCrLf & "Sent:     " & sCommandInHexStr
            ComStr += vbCrLf & "Expected: " & checkstr
            ComStr += vbCrLf & "Received: " & response
            Throw New Exception("OUT: ERROR: Getting OUT's HCI response: failed." & "[" & ex.Message & "]" & vbCrLf & ComStr)

        End Try


        Return (bResult)
    End Function

    ''' <summary>
    ''' Formats bytes as 0x followed by two uppercase hex digits for each byte, e.g. {&amp;H0A,
    ''' &amp;HFF} gives "0x0AFF"; an empty array gives Nothing rather than "0x".
    ''' </summary>
    Private Shared Function ByteArrayToHexString(ByRef ar() As Byte) As String
        If ar.Length = 0 Then Return Nothing
        ByteArrayToHexString = "0x"
        Dim i As Int16
        For i = 0 To (ar.Length - 1)
            ByteArrayToHexString &= ar(i).ToString("X2")
        Next
    End Function

    ''' <summary>
    ''' Reads one reply; any failure while reading is replaced by a time-out message that drops the
    ''' original exception.
    ''' </summary>
    Public Shared Function GetQueryResult(ByRef resultstr As String) As Boolean
        Dim iCount As Integer = 0
        Dim bResult As Boolean = False
        iCount = ute.HexStringToByteArray(resultstr).Length
        Try
            Dim response As String
            response = CommandLineInterface.ReadResponse("")
        Catch ex As Exception
            Throw New Exception("Query Result error  - time out ")
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Overload without a config file; the overload below is the one that loads settings and starts
    ''' the program.
    ''' </summary>
    Public Shared Sub Initialize()
        Try
        Catch ex As Exception
            Throw New Exception("BTCLI: Unable to launch process from default." & vbCrLf)
        End Try
    End Sub

    ''' <summary>
    ''' Loads launch settings (FileName, Arguments) from the XML config file, starts the program
    ''' through CommandLineInterface.initialize and inspects its first output. FileMode.Open makes a
    ''' missing file throw before anything starts, and a deserialization failure propagates without
    ''' the message box below. If either failure string is in the launch output, bBTCLILoaded is set
    ''' False and OUTException is thrown; otherwise it is set True.
    ''' </summary>
    Public Shared Sub Initialize(ByVal sConfigFile As String)
        ' Launch OUT
        Dim serializer As New XmlSerializer(GetType(CommandInterface))
        Dim file As New FileStream(sConfigFile, FileMode.Open) 'Stream of file
        Dim launchexe As CommandInterface
        Try
            launchexe = CType(serializer.Deserialize(file), CommandInterface)
        Finally
            file.Close()
        End Try
        Try

            If CommandLineInterface.initialize(launchexe.FileName, launchexe.Arguments) Then
                ' When initialize returns True, the settings are serialized back, and Truncate
                ' clears the old content so no stale XML is left after the new document.
                file = New FileStream(sConfigFile, FileMode.Truncate, FileAccess.ReadWrite, FileShare.Delete)
                serializer.Serialize(file, launchexe)
                file.Close()
            End If

            Dim response As String
            response = CommandLineInterface.ReadResponse("")

            If response.Contains("HCI TRANSPORT FAILED") Or response.Contains("USB handle lost") Then
                CommandLineInterface.bBTCLILoaded = False
                ' Errors specific to BTCLI were found in the response.
                ' Advise the user to check their launch location.
                Throw New OUTException("BTCLI: Error: Failed to connect to OUT. Key error messages are present in launch response. Please ensure the device is connected and accessible through the current launch settings." & vbCrLf & vbCrLf & _
                                        "Received: " & response & vbCrLf & _
                                        "Launch location: " & launchexe.FileName & " " & launchexe.Arguments)
            Else
                CommandLineInterface.bBTCLILoaded = True
            End If
        Catch ex As OUTException
            Throw ex
        Catch ex2 As GenericException
            ' GenericException messages get their <INTERFACE> placeholder filled and are rethrown
            ' as OUTException.
            Dim Msg As String = ex2.Message
            Msg = Msg.Replace("<INTERFACE>", "BTCLI")
            Throw New OUTException(Msg)
        Catch exe As Exception
            ' Only exceptions outside the two handled types show a modal error box naming the
            ' program and its arguments before being rethrown.
            MessageBox.Show("Failed to launch target Command Line Interface program: " & launchexe.FileName & " " & launchexe.Arguments, "Failed to Launch", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0, False)
            Throw exe
        End Try
    End Sub


End Class
