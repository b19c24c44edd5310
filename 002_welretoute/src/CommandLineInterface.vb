' Drives an external command-line program as a child process: initialize launches it with
' redirected standard input and output, WriteCommand sends text, ReadResponse polls for the reply,
' and checkFullCommandResponseAgainstTree pulls a number out of that reply. Output arrives on a
' background event and is appended to the shared sAsynchronousBuffer, which WriteCommand clears
' before sending and ReadResponse clears after reading, so each reply holds only output produced
' after its command. Expected responses carry a "<RESULT...>" placeholder whose surrounding text
' marks where the value sits and whose comma-separated options pick the base, byte order and a
' length limit. All state is Shared, so the class works on one process at a time, and initialize
' must run before WriteCommand.
Imports System.Threading
Imports System.Text.RegularExpressions
Public Class CommandLineInterface
    Private Const TIMEOUT_DELAY_MS As Integer = 180000

    ''' <summary>
    ''' Byte order of the hex digits in a reply; Little makes checkFullCommandResponseAgainstTree
    ''' reverse the byte pairs before converting.
    ''' </summary>
    Public Enum Endian
        Big
        Little
    End Enum
    ''' <summary>
    ''' Base used to read the extracted digits; in both cases the value is returned as uppercase hex
    ''' text.
    ''' </summary>
    Private Enum Format
        Hexadecimal
        Dec
    End Enum
    ''' <summary>
    ''' The parsers find "&lt;RESULT", then the first "&gt;" after it; the text between holds
    ''' comma-separated options (such as "H", "D", "L", "B" or a digit count) and the text on either
    ''' side marks where the value sits in the program's output.
    ''' </summary>
    Public Const sResultStringFormat As String = "<RESULT,#>"
    Public Const sResultStringFormatIndicator As String = "<RESULT"
    Public Const sResultStringFormatEndicator As String = ">"
    Public Const sResultStringFormatParameterIndicator As String = "<RESULT,"
    Public Const sResultStringFormatNocator As String = "<RESULT>"
    ''' <summary>
    ''' These tokens go literally into the text of the GenericException messages thrown below.
    ''' </summary>
    Public Const sGenericInterface As String = "<INTERFACE>"
    Public Const sGenericCommand As String = "<COMMANDNAME>"
    Public Const sGenericStep As String = "<STEP>"
    Public Const sGenericSent As String = "<SENT>"
    Public Const FrequencyHexFlag As String = "<F,H>"
    Public Const FrequencyDecFlag As String = "<F,D>"
    Public Const LengthHexFlag As String = "<L,H>"
    Public Const LengthDecFlag As String = "<L,D>"
    Public Const PayloadHexFlag As String = "<P,H>"
    Public Const PayloadDecFlag As String = "<P,D>"
    Public Const PHYHexFlag As String = "<PHY,H>"
    Public Const PHYDecFlag As String = "<PHY,D>"
    Public Const ModIndexHexFlag As String = "<MI,H>"
    Public Const ModIndexDecFlag As String = "<MI,D>"
    Public Const FrequencyFlag As String = "<F>"
    Public Const LengthFlag As String = "<L>"
    Public Const PayloadFlag As String = "<P>"
    Public Const PHYFlag As String = "<PHY>"
    Public Const ModIndexFlag As String = "<MI>"
    Public Const WaitFlag As String = "<WAIT,#>"

    ''' <summary>
    ''' Settings of the latest initialize call, reused by WriteCommand to relaunch after a failed
    ''' write and by Uninitialize when it launches the kill-server run.
    ''' </summary>
    Private Shared currentFilename As String
    Private Shared currentArguments As String
    ''' <summary>
    ''' Seconds ReadResponse keeps polling before it gives up and returns whatever it has.
    ''' </summary>
    Private Shared currentTimeout As Integer
    Private Shared timeoutFlag As Boolean = False
    ''' <summary>
    ''' Uninitialize reads bADBLoaded to decide on the kill-server step and clears both flags at its
    ''' end.
    ''' </summary>
    Public Shared bBTCLILoaded As Boolean = False
    Public Shared bADBLoaded As Boolean = False

    Private Shared _outputStreamReader As IO.StreamReader
    Private Shared _inputStreamWriter As IO.StreamWriter
    Public Shared sDebugModeLastReceived As String = ""
    ''' <summary>
    ''' Stdout lines are appended with no separator, so lines "OK" and "42" read as "OK42"; the
    ''' output event writes it and ReadResponse reads it.
    ''' </summary>
    Public Shared sAsynchronousBuffer As String = ""
    ''' <summary>
    ''' Replaced by every initialize call; every other method acts on whichever process was launched
    ''' last.
    ''' </summary>
    Private Shared commandInterfaceProcess As New Process()

    ''' <summary>
    ''' Uses 5 as the timeout, which becomes 5 seconds of polling in ReadResponse.
    ''' </summary>
    Public Shared Function initialize(ByRef FileName As String, ByRef arguments As String) As Boolean
        Return initialize(FileName, arguments, 5)
    End Function
    ''' <summary>
    ''' Returns True only when an alternate path was accepted; FileName is ByRef, so the caller's
    ''' variable then holds the new path. The timeout arrives as a String and is converted to
    ''' Integer when stored in currentTimeout, so a non-numeric value throws at that assignment.
    ''' </summary>
    Public Shared Function initialize(ByRef FileName As String, ByRef arguments As String, ByVal timeout As String) As Boolean
        Dim altFileLaunching As Boolean = False
        ' Only an existing file passes this test; a bare name that would resolve through the
        ' search path still falls into the alternate-path search.
        If Not System.IO.File.Exists(FileName) Then
            MessageBox.Show("Failed to locate target Command Line Interface program. Please check the launch path: " + FileName + " " + arguments + vbCrLf + "Attempting alternate launch paths..", "Failed to Launch", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, 0, False)

            ' When the name matches neither known program the list stays empty, the loop does
            ' nothing and the exception below is thrown.
            Dim commandLineInterfaceLocations As String() = {}
            If FileName.Contains("adb.exe") Then
                commandLineInterfaceLocations = {"C:\Program Files\Android\android-sdk\platform-tools\adb.exe"}
            ElseIf FileName.Contains("btcli") Then
                commandLineInterfaceLocations = {"C:\Program Files\CSR\BlueSuite\btcli.exe",
                                                        "C:\Program Files\CSR\BlueSuite 2.4\btcli.exe",
                                                        "C:\Program Files\CSR\BlueSuite BetaMainLine 32\btcli.exe"}
            End If

            For locationIndex As Integer = 0 To commandLineInterfaceLocations.Length - 1
                If System.IO.File.Exists(commandLineInterfaceLocations(locationIndex)) Then
                    ' The user is asked per existing candidate; answering No moves on to the next
                    ' one, and declining them all ends in the exception.
                    If MessageBox.Show("Command Line Interface software located. Would you like to set the launch path to the new location?" + vbCrLf + commandLineInterfaceLocations(locationIndex), "Failed to Launch", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, False) = DialogResult.Yes Then
                        FileName = commandLineInterfaceLocations(locationIndex)
                        altFileLaunching = True
                        Exit For
                    End If
                End If
            Next
            If Not altFileLaunching Then
                Throw New GenericException(sGenericInterface + ": Error: Unable to locate target launch file." + vbCrLf + "File not found: " + FileName)
            End If
        End If

        ' Saved before launch so a later relaunch uses the same file, arguments and timeout,
        ' including an accepted alternate path.
        currentFilename = FileName
        currentArguments = arguments
        currentTimeout = timeout

        commandInterfaceProcess = New Process()

        With commandInterfaceProcess
            ' Redirecting standard streams requires UseShellExecute to be False; CreateNoWindow
            ' keeps the console hidden.
            .StartInfo.UseShellExecute = False
            .StartInfo.CreateNoWindow = True
            .StartInfo.RedirectStandardOutput = True
            .StartInfo.RedirectStandardInput = True
            .StartInfo.FileName = FileName
            .StartInfo.Arguments = arguments
            .Start()

            ' WriteCommand writes to this stream; the process's standard output is never read
            ' synchronously.
            _inputStreamWriter = .StandardInput
            'Asynchronous read keeps the process from locking up or exiting;
            ' instead it runs async and appends the results of every ReadLine() to a global string variable that gets checked everytime.
            AddHandler .OutputDataReceived, AddressOf DataAvailableToRead
            ' Output events start only after this call, so the handler attached just above
            ' receives every line from the first one.
            .BeginOutputReadLine()
        End With

        Return altFileLaunching
    End Function

    ''' <summary>
    ''' Runs on a background thread for each output line; Data is Nothing at end of stream and empty
    ''' for a blank line, and both are dropped.
    ''' </summary>
    Private Shared Sub DataAvailableToRead(ByVal sendingProcess As Object, ByVal outLine As System.Diagnostics.DataReceivedEventArgs)
        ' Collect the command output. 
        If Not String.IsNullOrEmpty(outLine.Data) Then
            ' Add the text to the collected output.
            sAsynchronousBuffer &= outLine.Data
        End If
    End Sub

    Public Shared Sub clearInputBuffer()
        CommandLineInterface.sAsynchronousBuffer = ""
    End Sub
    ''' <summary>
    ''' Clearing the buffer first means the next ReadResponse sees only output produced after this
    ''' command. Returns True once every piece is written, which says nothing about whether the
    ''' program accepted it.
    ''' </summary>
    Public Shared Function WriteCommand(ByVal command As String, ByVal retry As Boolean) As Boolean
        Try
            'reset buffer
            clearInputBuffer()


            'to cover cases where multiple commands are loaded as one in the CLI
            Dim userCommands() As String = command.Split(Chr(13))
            ' False only while writing the first piece. Splitting on CR turns "a" & vbCr & "b"
            ' into "a" then "b", written as "a" & vbCrLf followed by "b" & vbCr.
            Dim bCommand As Boolean = False
            For Each userCommand As String In userCommands
                If Not bCommand Then
                    _inputStreamWriter.Write(userCommand + vbCrLf)
                Else
                    _inputStreamWriter.Write(userCommand + Chr(13))
                End If
                bCommand = True
                ' One second per piece, so a command with three pieces takes at least three
                ' seconds before ReadResponse can start.
                System.Threading.Thread.Sleep(1000)
            Next
            Return True

        Catch ex As Exception
            'restart CLI process
            Uninitialize()
            ' The relaunch reuses the saved settings; if the program file is now missing,
            ' initialize throws out of this Catch block.
            initialize(currentFilename, currentArguments, currentTimeout)

            If retry Then
                ' Passing False limits the recovery to one retry; a second failure returns False.
                Return WriteCommand(command, False)
            End If
            Return False
        End Try
    End Function

    'reads all lines in current buffer
    'checks for a response string in question
    'if not present, waits for some timeout amount and continues reading buffer, repeating the process
    Public Shared Function ReadResponse(ByVal stepItem_Receive As String) As String
        Dim outputLine As String = ""
        Dim validateSubstring As Integer = -1
        Dim respIsMissing As Boolean
        Dim validateEndingSubstring As Integer = -1
        Dim readCursor As Integer = 0
        ' Stays empty when "<RESULT" has no closing ">", and then the wait below ends on any
        ' non-empty output.
        Dim validateSubstrings() As String = {}

        ' Expected text "VAL=<RESULT,4> OK" becomes the pieces "VAL=" and " OK", both of which
        ' must appear in the output before reading stops.
        validateSubstring = stepItem_Receive.IndexOf(sResultStringFormatIndicator)
        If validateSubstring <> -1 Then
            validateEndingSubstring = stepItem_Receive.Substring(validateSubstring, stepItem_Receive.Length() - validateSubstring).IndexOf(sResultStringFormatEndicator)
            If validateEndingSubstring <> -1 Then
                ' Replace removes every copy of the placeholder text, but the split below is made
                ' at the position of the first one.
                stepItem_Receive = stepItem_Receive.Replace(stepItem_Receive.Substring(validateSubstring, validateEndingSubstring + 1), "")
                ' After the removal, the text that followed the placeholder starts at
                ' validateSubstring, so the second piece is everything after it.
                validateSubstrings = {stepItem_Receive.Substring(0, validateSubstring), stepItem_Receive.Substring(validateSubstring, stepItem_Receive.Length - validateSubstring)}
            End If
        Else
            ' With no placeholder the whole expected text must appear; an empty expected text only
            ' requires some output.
            validateSubstrings = {stepItem_Receive}
        End If

        ' Both deadlines are fixed here, before polling: one for the reply and a short one that
        ' applies only once the process has exited.
        Dim readTimeout As DateTime = DateTime.Now.AddSeconds(currentTimeout)
        Dim processTimeout As DateTime = DateTime.Now.AddSeconds(5)
        readCursor = 0

        respIsMissing = True
        ' Keeps polling while the buffer is empty or an expected piece is missing, until the reply
        ' timeout passes; once the process has exited it stops after 5 seconds from the start.
        While ((outputLine.Length() = 0) Or respIsMissing) And (DateTime.Now <= readTimeout) And (Not commandInterfaceProcess.HasExited Or DateTime.Now < processTimeout)

            System.Threading.Thread.Sleep(100)

            ' Reads the whole buffer every 100 ms, so a reply split across several output lines is
            ' still matched as one string.
            outputLine = sAsynchronousBuffer
            respIsMissing = False
            For Each expectedSubstring As String In validateSubstrings
                ' Empty pieces are skipped, which covers a placeholder at the very start or end of
                ' the expected text.
                If (Not String.IsNullOrEmpty(expectedSubstring) And Not outputLine.Contains(expectedSubstring)) Then
                    respIsMissing = True
                End If
            Next

        End While

        ' The buffer is cleared whether the wait succeeded or timed out, so a partial or empty
        ' reply is returned as is and its text will not reappear in the next read.
        CommandLineInterface.clearInputBuffer()
        Return outputLine
    End Function

    'NOTE: does not catch errors in error dialog box format
    Private Shared Function parseResponseStringParsingVariables(ByRef startingIndicators As String, ByRef endingIndicators As String, ByVal stepItem_sReceive As String) As Integer
        ' Splits an expected response around its placeholder: startingIndicators gets the text
        ' before "<RESULT", endingIndicators the text after the closing ">", and the number inside
        ' is returned. For "X=<RESULT,4>;" it sets "X=" and ";" and returns 4.
        Dim stepItem_sReceiveStringDelimited As String
        Dim StepItem_Receive_Index As Integer
        Dim parsingVarStartIndexOf As Integer
        Dim stepItem_sReceive_ResultFormat As String

        StepItem_Receive_Index = stepItem_sReceive.IndexOf(sResultStringFormatIndicator)
        If StepItem_Receive_Index < 0 Then
            Throw New GenericException(sGenericInterface + ": Error: Parsing command failed: " + sGenericCommand + vbCrLf + "Unable to locate Result Format  """ + sResultStringFormat + """ in the Expected Response:" + vbCrLf + "Please check Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Expected Response: " + stepItem_sReceive + vbCrLf)
        End If

        startingIndicators = stepItem_sReceive.Substring(0, StepItem_Receive_Index)
        stepItem_sReceiveStringDelimited = stepItem_sReceive.Substring(StepItem_Receive_Index + sResultStringFormatIndicator.Length(), stepItem_sReceive.Length() - StepItem_Receive_Index - sResultStringFormatIndicator.Length())

        ' Checks run in this order: the unfilled template "<RESULT,#>" is rejected first, then a
        ' missing ">" or a first ">" that sits before "<RESULT", as in "a>b<RESULT,2>".
        If stepItem_sReceive.Contains(sResultStringFormat) Then
            Throw New GenericException(sGenericInterface + ": Error: Parsing command failed: " + sGenericCommand + vbCrLf + "Located in Expected Response: """ + sResultStringFormat + """. Please replace # with the number of places containing the command's result. " + vbCrLf + "Please check Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Expected Response: " + stepItem_sReceive + vbCrLf)
        ElseIf Not stepItem_sReceive.Contains(sResultStringFormatIndicator) Or _
            Not stepItem_sReceive.Contains(sResultStringFormatEndicator) Or _
            StepItem_Receive_Index >= stepItem_sReceive.IndexOf(sResultStringFormatEndicator) Then

            Throw New GenericException(sGenericInterface + ": Error: Parsing command failed: " + sGenericCommand + vbCrLf + "Unable to locate Result Format  """ + sResultStringFormat + """ in the Expected Response:" + vbCrLf + "Please check Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Expected Response: " + stepItem_sReceive + vbCrLf)
        End If

        'seek till delimiter for format types
        parsingVarStartIndexOf = stepItem_sReceiveStringDelimited.IndexOf(sResultStringFormatEndicator)
        ' The options follow the comma after "<RESULT" ("<RESULT,4>" gives "4").
        stepItem_sReceive_ResultFormat = stepItem_sReceiveStringDelimited.Substring(0, parsingVarStartIndexOf).TrimStart(","c)
        endingIndicators = ""
        ' Text is taken only when at least one character follows ">"; otherwise endingIndicators
        ' stays empty.
        If stepItem_sReceiveStringDelimited.Length() - 1 > parsingVarStartIndexOf Then
            endingIndicators = stepItem_sReceiveStringDelimited.Substring(parsingVarStartIndexOf + 1, stepItem_sReceiveStringDelimited.Length() - parsingVarStartIndexOf - 1)
        End If
        ' A bare "<RESULT>" leaves no options and is rejected before any integer parsing.
        If stepItem_sReceive_ResultFormat.Length() = 0 Then
            Throw New GenericException(sGenericInterface + ": Error: Parsing command failed: " + sGenericCommand + vbCrLf + "Error attempting to parse for an integer within Expected Response """ + sResultStringFormatIndicator + stepItem_sReceive_ResultFormat + sResultStringFormatEndicator + """." + vbCrLf + "No characters were present." + vbCrLf + "Please check the " + sResultStringFormat + " value for Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Expected Response: " + stepItem_sReceive + vbCrLf)
        End If
        Try
            ' A value such as "4x" fails to parse and is rethrown as a GenericException that names
            ' the option text.
            parseResponseStringParsingVariables = Integer.Parse(stepItem_sReceive_ResultFormat)
        Catch ex As Exception
            Throw New GenericException(sGenericInterface + ": Error: Parsing command failed: " + sGenericCommand + vbCrLf + "Error attempting to parse for an integer within Expected Response """ + stepItem_sReceive_ResultFormat + """." + vbCrLf + "Unexpected characters were present." + vbCrLf + "Please check the " + sResultStringFormat + " value for Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Expected Response: " + stepItem_sReceive + vbCrLf)
        End Try
    End Function


    Public Shared Function wipeForQueryOnly(ByVal stepItem_Receive As String) As String
        Dim validateSubstring As Integer = -1
        Dim outString As String = ""
        Dim validateEndingSubstring As Integer = -1

        validateSubstring = stepItem_Receive.IndexOf(sResultStringFormatIndicator)
        validateEndingSubstring = stepItem_Receive.IndexOf(sResultStringFormatEndicator)

        Return stepItem_Receive
    End Function

    ''' <summary>
    ''' Finds the value in a reply by pairing each position after the leading text with each
    ''' position of the trailing text, then parsing the span between them. With expected
    ''' "VAL=&lt;RESULT,H,L,4&gt;;" and output "VAL=3412;", the span "3412" is reordered as
    ''' little-endian to "1234" and returned as "1234". Any failure ends in a GenericException.
    ''' </summary>
    Public Shared Function checkFullCommandResponseAgainstTree(ByVal stepItem_Receive As String, ByVal outputtedstring As String, ByVal defaultEndian As Endian) As String
        Dim stepItem_sReceiveStringDelimited As String
        Dim resultFormatEnd As String = ""
        Dim resultFormatDefault As String = ""
        Dim multipleEvalString As String = outputtedstring
        Dim leadingIndicators As String
        Dim responseFlagStartIndexOf, endingIndicatorStartIndexOf, len, checkLeadingIndex, checkEndingIndex As Integer
        Dim checkLeadingIndexes As List(Of Integer)
        Dim checkEndingIndexes As List(Of Integer)
        Dim readFormat As Format
        Dim readEndian As Endian
        Dim readFormatFoundStrings() As String
        Dim rejoinREad As String

        ' An empty reply fails at once, before any parsing of the expected text.
        If outputtedstring.Length() = 0 Then
            Throw New GenericException(sGenericInterface + ": Error: Failed to get response for Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Sent: " + sGenericSent + vbCrLf + "Expected: " + stepItem_Receive + vbCrLf + "Received: <EMPTY>")
        End If

        responseFlagStartIndexOf = stepItem_Receive.IndexOf(sResultStringFormatIndicator)
        If responseFlagStartIndexOf = -1 Then
            Throw New GenericException(sGenericInterface + ": Error: Failed to parse response flags for Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Sent: " + sGenericSent + vbCrLf + "Expected: " + stepItem_Receive + vbCrLf + "Received: " + outputtedstring + vbCrLf + "Error: Unable to locate required flag indicators in the Expected response: """ + sResultStringFormat + """")
        End If
        ' The options text runs from just after "<RESULT" to the first ">" after it.
        stepItem_sReceiveStringDelimited = stepItem_Receive.Substring(responseFlagStartIndexOf + sResultStringFormatIndicator.Length(),
                                                                      stepItem_Receive.Length() - responseFlagStartIndexOf - sResultStringFormatIndicator.Length())
        endingIndicatorStartIndexOf = stepItem_sReceiveStringDelimited.IndexOf(sResultStringFormatEndicator)
        ' Without a ">" after "<RESULT" the index stays -1 for the check below.
        If endingIndicatorStartIndexOf <> -1 Then
            stepItem_sReceiveStringDelimited = stepItem_sReceiveStringDelimited.Substring(0, endingIndicatorStartIndexOf)
            ' Converted to an absolute index just past ">": for "VAL=<RESULT,H,L,4>;" the ">" sits
            ' at 6 in the tail, so 6 + 4 + 7 + 1 = 18, which is where ";" begins.
            endingIndicatorStartIndexOf = endingIndicatorStartIndexOf + responseFlagStartIndexOf + sResultStringFormatIndicator.Length() + sResultStringFormatEndicator.Length()
        End If

        ' Only a missing ">" can reach this throw, since a missing "<RESULT" already threw above.
        If responseFlagStartIndexOf = -1 Or Not endingIndicatorStartIndexOf <> -1 Then
            Throw New GenericException(sGenericInterface + ": Error: Failed to parse response flags for Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Sent: " + sGenericSent + vbCrLf + "Expected: " + stepItem_Receive + vbCrLf + "Received: " + outputtedstring + vbCrLf + "Unable to locate required flag indicators in the Expected response: """ + sResultStringFormatIndicator + """ and """ + sResultStringFormatEndicator + """")
        Else
            checkLeadingIndexes = New List(Of Integer)
            checkEndingIndexes = New List(Of Integer)
            readFormat = Format.Hexadecimal
            readEndian = defaultEndian

            ' The integer is read as a Boolean, so any nonzero index takes this branch and a
            ' placeholder at index 0 takes the Else branch.
            If responseFlagStartIndexOf Then
                leadingIndicators = stepItem_Receive.Substring(0, responseFlagStartIndexOf)
                Dim currentShift As Integer = 0
                'there may be multiple occurences of the header or the same text as the header
                '   checks for last occurence of the header only, assumes full match OK
                While multipleEvalString.Contains(leadingIndicators)
                    'get location of first occurence
                    checkLeadingIndex = multipleEvalString.IndexOf(leadingIndicators) + leadingIndicators.Length()
                    'record location as a shift variable for the entire check
                    checkLeadingIndexes.Add(checkLeadingIndex + currentShift)
                    'adjust the index for matched variable and measure the remaining string for the next check
                    multipleEvalString = multipleEvalString.Substring(checkLeadingIndex, multipleEvalString.Length() - checkLeadingIndex)
                    'keep track of full length of checked string for the next regex index check
                    currentShift = currentShift + checkLeadingIndex
                End While
                ' Every non-overlapping match was recorded: in "VAL=12;VAL=34;" the positions
                ' after "VAL=" are 4 and 11.
                If checkLeadingIndexes.Count() = 0 Then
                    Throw New GenericException(sGenericInterface + ": Error: Failed to parse response for Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Sent: " + sGenericSent + vbCrLf + "Expected: " + stepItem_Receive + vbCrLf + "Received: " + outputtedstring + vbCrLf + "Unable to locate leading indicator in Received response: """ + leadingIndicators + """")
                End If
            Else
                ' No leading text means the value may start at the beginning of the reply.
                checkLeadingIndexes.Add(0)
            End If

            Dim endingIndicators As String
            multipleEvalString = outputtedstring
            ' Trailing text exists only when the expected text goes on past ">".
            If stepItem_Receive.Length() <> endingIndicatorStartIndexOf Then
                endingIndicators = stepItem_Receive.Substring(endingIndicatorStartIndexOf, stepItem_Receive.Length() - endingIndicatorStartIndexOf)
                Dim currentShift As Integer = 0
                ' Start positions of every match are recorded; in "VAL=12;VAL=34;" the ";"
                ' positions are 6 and 13.
                While multipleEvalString.Contains(endingIndicators)
                    checkEndingIndex = multipleEvalString.IndexOf(endingIndicators)
                    checkEndingIndexes.Add(checkEndingIndex + currentShift)
                    multipleEvalString = multipleEvalString.Substring(checkEndingIndex + endingIndicators.Length(), multipleEvalString.Length() - (checkEndingIndex + endingIndicators.Length()))
                    currentShift = currentShift + (checkEndingIndex + endingIndicators.Length())
                End While
                If checkEndingIndexes.Count() = 0 Then
                    Throw New GenericException(sGenericInterface + ": Error: Failed to parse response for Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Sent: " + sGenericSent + vbCrLf + "Expected: " + stepItem_Receive + vbCrLf + "Received: " + outputtedstring + vbCrLf + "Unable to locate ending indicator in Received response: """ + endingIndicators + """")
                End If
            Else
                ' No trailing text means the value may run to the end of the reply.
                checkEndingIndexes.Add(outputtedstring.Length())
            End If
            ' Zero means no length limit; a numeric option sets the number of characters kept from
            ' each span.
            Dim rtrimEndTrim As Integer = 0

            If stepItem_sReceiveStringDelimited.Length() > 0 Then
                If stepItem_sReceiveStringDelimited.StartsWith(",") Then
                    stepItem_sReceiveStringDelimited = stepItem_sReceiveStringDelimited.Remove(0, 1)
                End If
                ' Options are matched by containment in this order: any token with H means hex,
                ' then D means decimal, then L little-endian, then B big-endian; other tokens are
                ' tried as integers and ignored when they do not parse. The defaults are hex and
                ' the caller's byte order.
                readFormatFoundStrings = stepItem_sReceiveStringDelimited.ToUpper.Split(",")
                For Each readFormatFoundString As String In readFormatFoundStrings
                    If readFormatFoundString.Contains("H") Or readFormatFoundString.Contains("HEX") Then
                        readFormat = Format.Hexadecimal
                    ElseIf readFormatFoundString.Contains("D") Or readFormatFoundString.Contains("DEC") Then
                        readFormat = Format.Dec
                    ElseIf readFormatFoundString.Contains("L") Or readFormatFoundString.Contains("LITTLE") Then
                        readEndian = Endian.Little
                    ElseIf readFormatFoundString.Contains("B") Or readFormatFoundString.Contains("BIG") Then
                        readEndian = Endian.Big
                    Else
                        Try
                            rtrimEndTrim = Integer.Parse(readFormatFoundString)

                        Catch ex As Exception
                            'throw out any invalid character inclusion
                        End Try
                    End If
                Next
            End If

            multipleEvalString = outputtedstring
            rejoinREad = ""
            ' Leading positions are tried from first to last, each with ending positions from last
            ' to first, so with repeated markers the first span tried reaches from the first
            ' leading match to the last ending match.
            For checkLeadingIndex = 0 To checkLeadingIndexes.Count() - 1
                'iterate backwards to work with the latest matching string first
                For checkEndingIndex = checkEndingIndexes.Count() - 1 To 0 Step -1
                    ' Pairs whose ending lies at or before the leading position are skipped.
                    len = checkEndingIndexes(checkEndingIndex) - checkLeadingIndexes(checkLeadingIndex)
                    If len > 0 Then
                        ' The limit shrinks to the span length, and the smaller value carries over
                        ' to every later pair.
                        If len < rtrimEndTrim Then
                            rtrimEndTrim = len
                        End If
                        Try
                            stepItem_sReceiveStringDelimited = multipleEvalString.Substring(checkLeadingIndexes(checkLeadingIndex), checkEndingIndexes(checkEndingIndex) - checkLeadingIndexes(checkLeadingIndex))
                            ' Each raw span is collected for the final error message, separated by
                            ' "; ".
                            rejoinREad = rejoinREad + stepItem_sReceiveStringDelimited + "; "
                            If Not rtrimEndTrim = 0 Then
                                stepItem_sReceiveStringDelimited = stepItem_sReceiveStringDelimited.Substring(0, rtrimEndTrim)
                            End If
                            'handling specific string formatting read for extracting the DATUM
                            stepItem_sReceiveStringDelimited = stepItem_sReceiveStringDelimited.Replace("0x", "")
                            If readFormat = Format.Hexadecimal Then
                                Dim parsingHex As New Regex("[^0-9^a-f^A-F]")
                                ' Every run of non-hex characters becomes a split point, so "1 23"
                                ' gives pieces "1" and "23".
                                stepItem_sReceiveStringDelimited = parsingHex.Replace(stepItem_sReceiveStringDelimited, ";")
                                Dim byteStringHex() As String = stepItem_sReceiveStringDelimited.Split(";")
                                Dim evenHexString As String = ""
                                For Each hexString As String In byteStringHex
                                    ' Odd-length pieces are left-padded to whole bytes: "1" and
                                    ' "23" join as "0123".
                                    If hexString.Length() Mod 2 = 1 Then
                                        hexString = "0" + hexString
                                    End If
                                    evenHexString = evenHexString + hexString
                                Next
                                stepItem_sReceiveStringDelimited = evenHexString
                                ' Reverses whole byte pairs, so "0123" becomes "2301"; Big leaves
                                ' the order unchanged.
                                If readEndian = Endian.Little Then

                                    stepItem_sReceiveStringDelimited = LittleEndianToBigEndian(stepItem_sReceiveStringDelimited)
                                ElseIf readEndian = Endian.Big Then

                                End If
                            ElseIf readFormat = Format.Dec Then
                                ' Decimal mode keeps only digits, so "-42 ms" becomes "42".
                                Dim parsingDec As New Regex("[^0-9]")
                                stepItem_sReceiveStringDelimited = parsingDec.Replace(stepItem_sReceiveStringDelimited, "")
                            End If
                            ' Without a length limit, each failed conversion drops the last
                            ' character and tries again: hex "123456789" overflows Int32, then
                            ' "12345678" converts and is returned.
                            For attempt = stepItem_sReceiveStringDelimited.Length To 1 Step -1
                                Try
                                    If readFormat = Format.Hexadecimal Then
                                        stepItem_sReceiveStringDelimited = Hex(Convert.ToInt32(stepItem_sReceiveStringDelimited, 16))
                                    ElseIf readFormat = Format.Dec Then
                                        ' The decimal value is also returned as hex text: "42"
                                        ' gives "2A", and "3000000000" overflows, then "300000000"
                                        ' gives "11E1A300".
                                        stepItem_sReceiveStringDelimited = Hex(Convert.ToInt32(stepItem_sReceiveStringDelimited, 10))
                                    End If

                                    Return stepItem_sReceiveStringDelimited
                                Catch ex As Exception
                                    ' With a length limit set, one failed conversion ends this
                                    ' pair and the loop moves to the next one.
                                    If Not rtrimEndTrim = 0 Then
                                        attempt = 1 'exit condition for the loop
                                    ElseIf stepItem_sReceiveStringDelimited.Length() > 1 Then
                                        stepItem_sReceiveStringDelimited = stepItem_sReceiveStringDelimited.Substring(0, stepItem_sReceiveStringDelimited.Length() - 1)
                                    End If
                                End Try
                            Next
                        Catch ex As Exception
                            'index out of range, shouldn't happen???
                        End Try
                    End If
                Next
            Next

            ' Reached only when no pair produced a convertible value; the message lists every raw
            ' span that was tried.
            Throw New GenericException(sGenericInterface + ": Error: Failed to parse response for Interface: " + sGenericInterface + " " + sGenericCommand + " Step: " + sGenericStep + vbCrLf + "Sent: " + sGenericSent + vbCrLf + "Expected: " + stepItem_Receive + vbCrLf + "Received: " + outputtedstring + vbCrLf + "Failed to locate a parseable response string. Please adjust the Command Automation fields." + vbCrLf + "Data:" + rejoinREad)
        End If

    End Function

    ''' <summary>
    ''' Reverses the order of two-character groups after left-padding an odd-length input: "1A2B3"
    ''' becomes "01A2B3" and then "B3A201". Empty input is returned unchanged.
    ''' </summary>
    Public Shared Function LittleEndianToBigEndian(ByVal litEndian As String) As String
        'assumes input is in Little String Array
        Dim bigEndian As String = ""
        Dim stringLen As Integer
        If litEndian.Length() > 0 Then
            If litEndian.Length() Mod 2 > 0 Then
                litEndian = "0" + litEndian
            End If
            stringLen = litEndian.Length() / 2

            ' Each pair is prepended, so the last pair of the input ends up first.
            For hexPair As Integer = 0 To litEndian.Length() - 2 Step 2
                bigEndian = litEndian.Substring(hexPair, 2) + bigEndian
            Next
        Else
            Return litEndian
        End If
        Return bigEndian
    End Function
    ''' <summary>
    ''' Returns a new array in reverse order, so {1, 2, 3} gives {3, 2, 1}; an empty array gives an
    ''' empty array.
    ''' </summary>
    Public Shared Function LittleEndianToBigEndian(ByVal litEndian As Byte()) As Byte()
        Dim tempArray As Byte()
        Dim holdIter As Integer = litEndian.Length() - 1
        ReDim tempArray(holdIter)
        For byteIter As Integer = 0 To holdIter
            tempArray(holdIter - byteIter) = litEndian(byteIter)
        Next
        Return tempArray
    End Function

    ''' <summary>
    ''' Errors in each stage are swallowed, and both loaded flags are cleared at the end. For ADB
    ''' the current process is closed first, then adb is started with "kill-server" and that process
    ''' is closed in turn. The saved arguments and timeout stay those of the session, so a relaunch
    ''' starts the session again.
    ''' </summary>
    Public Shared Sub Uninitialize()
        Try
            If bADBLoaded = True Then
                'to give enough time for a launch command to unify with the shell
                System.Threading.Thread.Sleep(2000)
                ' Clearing the flag first keeps the nested call from entering this branch again;
                ' that call closes the session's input stream, handler and process.
                bADBLoaded = False
                Uninitialize()
                ' Both values are saved because initialize overwrites currentArguments and
                ' currentTimeout.
                Dim sessionArguments As String = currentArguments, sessionTimeout As Integer = currentTimeout
                ' This launch replaces commandInterfaceProcess and the input writer, so the
                ' statements after End If act on the kill-server process, not the session.
                initialize(currentFilename, "kill-server")
                currentArguments = sessionArguments : currentTimeout = sessionTimeout
            End If
            ' If nothing was ever initialized the writer is Nothing and this throws, skipping the
            ' handler removal and buffer clear but not the second Try.
            _inputStreamWriter.Close()
            RemoveHandler commandInterfaceProcess.OutputDataReceived, AddressOf DataAvailableToRead
            CommandLineInterface.clearInputBuffer()
        Catch ex As Exception
        End Try
        Try
            ' Close releases this component's resources; it does not end the running program.
            commandInterfaceProcess.Close()
            System.Threading.Thread.Sleep(0)
        Catch ex As Exception
        End Try
        CommandLineInterface.bBTCLILoaded = False
        CommandLineInterface.bADBLoaded = False
    End Sub

End Class
