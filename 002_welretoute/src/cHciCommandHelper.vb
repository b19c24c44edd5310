Imports System.IO

''' <summary>
''' Sends HCI commands to the device under test over RS232 or USB and checks the responses.
''' </summary>
Public Class cHciCommandHelper


  Private Enum Format
    Hexadecimal = 0
    Dec

  End Enum
  Public Enum Endian
    Big = 0
    Little

  End Enum
#Region "CommHandler RS232"
  ''' <summary>
  ''' Shared, so all instances use the same serial and USB port; a constructor that sets one
  ''' replaces it for every instance.
  ''' </summary>
  Private Shared m_CommPort As Rs232
  Private Shared m_USBPort As USB

  Public Sub New()
    'construct cHciCommandHelper without usb
  End Sub

  Public Sub New(ByRef usbInterface As USB)
    'constructor set usb port
    m_USBPort = usbInterface
  End Sub

  Public Sub New(ByVal sHciConfigFile As String)

    Dim fs As FileStream

    Dim m_CommPortProperty As CommPort

    Dim serializer As System.Xml.Serialization.XmlSerializer
    Dim bSelectInstruments As Boolean = False
    serializer = New System.Xml.Serialization.XmlSerializer(GetType(CommPort))

    ' FileMode.Open throws if the configuration file does not exist.
    fs = New FileStream(sHciConfigFile, FileMode.Open)
    Try
      m_CommPortProperty = serializer.Deserialize(fs)
    Finally
      fs.Close()
    End Try
    Dim IORead_Buffersize As Integer = 512

    ' A port on the same comId is reused; only a different comId creates a new Rs232.
    If m_CommPort Is Nothing OrElse _
            m_CommPort.Port <> m_CommPortProperty.comId Then

      If m_CommPort IsNot Nothing Then m_CommPort.Close()
      m_CommPort = New Rs232()

    End If


    ' A reused open port keeps its earlier rate, data bits, parity and stop bits. Rts and
    ' Timeout below are applied on every construction.
    If Not m_CommPort.IsOpen Then
      m_CommPort.Open(m_CommPortProperty.comId, _
                      m_CommPortProperty.comrate, _
                      m_CommPortProperty.comDataBit, _
                      m_CommPortProperty.comParity, _
                      m_CommPortProperty.comStopBit, _
                      IORead_Buffersize)
    End If

    m_CommPort.Rts = m_CommPortProperty.comRtsEnable
    m_CommPort.Timeout = m_CommPortProperty.timeOut


  End Sub

  Public Function PrepareCommandForRS232(ByVal ByteArray() As Byte) As Byte()
    ' The bound ByteArray.Length makes the array one longer than the input, with room for the
    ' leading byte: {&H03, &H0C, &H00} becomes {&H01, &H03, &H0C, &H00}.
    Dim PreparedArray(ByteArray.Length) As Byte
    PreparedArray(0) = 1
    Array.Copy(ByteArray, 0, PreparedArray, 1, ByteArray.Length)
    Return PreparedArray
  End Function

  Public Shared Function DoesItContainFlags(ByVal CommandWithParams As String) As Boolean
    Dim ContainsFlags As Boolean = False

    ' The WAIT tag is not counted here; waitTimerCheckAndWait handles it.
    If CommandWithParams.Contains("<F,H>") Or CommandWithParams.Contains("<L,H>") Or CommandWithParams.Contains("<P,H>") Or _
       CommandWithParams.Contains("<F,D>") Or CommandWithParams.Contains("<L,D>") Or CommandWithParams.Contains("<P,D>") Or _
       CommandWithParams.Contains("<F>") Or CommandWithParams.Contains("<L>") Or CommandWithParams.Contains("<P>") Then
      ContainsFlags = True
    End If

    Return ContainsFlags
  End Function

  Public Shared Function DoesItcontainWaitFlag(ByVal CommandwithParams As String) As Boolean
    Dim ContainsWaitFlag As Boolean = False

    ' Only the literal "<WAIT,#>" matches; a tag with a number, such as "<WAIT,5>", returns
    ' False.
    If CommandwithParams.Contains("<WAIT,#>") Then
      ContainsWaitFlag = True
    End If

    Return ContainsWaitFlag
  End Function

  ''' <summary>
  ''' rCommand is ByRef: sCommandInHexStr is overwritten with the substituted text, so later
  ''' logging shows what was actually sent.
  ''' </summary>
  Public Function SendHCICommand(ByRef rCommand As cOutCommands) As SEND_RESULT
    Dim Success As Boolean
    'Replace parameters on command
    Dim Result As SEND_RESULT = SEND_RESULT.ERROR_UNKNOWN

    'Determine the interface that should be employed
    If (rCommand.eControlHardware = CONTROL_HARDWARE.HW_RS232) Then

      ' A WAIT command is never written to the port. On serial the wait is checked before any
      ' tag replacement, on USB after it.
      If waitTimerCheckAndWait(rCommand.sCommandInHexStr) Then
        Result = SEND_RESULT.OK
        ' "return OK" in common block below
      Else

        'Check if the command has to be sent in hex or ascii
        'Send in HEX
        Dim ByteArray() As Byte

        ' Only a lowercase "0x" at position 0 selects hex; anything else, "0X" included, takes
        ' the ASCII path, which always runs tag replacement.
        If rCommand.sCommandInHexStr.IndexOf("0x") = 0 Then

          'Check if the command contains advanced flags. If it does replace them with their respective values.
          If DoesItContainFlags(rCommand.sCommandInHexStr) Then
            rCommand.sCommandInHexStr = ReplaceKnownCommandFlags(rCommand.sCommandName, rCommand.sCommandInHexStr)
          End If

          ByteArray = HexStringToByteArray(rCommand.sCommandInHexStr)
        Else
          'send in ASCII
          Dim ReplacedAscii As String
          ReplacedAscii = ReplaceKnownCommandFlags(rCommand.sCommandName, rCommand.sCommandInHexStr)
          rCommand.sCommandInHexStr = ReplacedAscii

          ByteArray = AsciStringToByteArray(ReplacedAscii)
        End If

        'Flush Buffer before write
        m_CommPort.ClearInputBuffer()

        m_CommPort.Write(ByteArray)

      End If

    ElseIf rCommand.eControlHardware = CONTROL_HARDWARE.HW_USB Then


      'If the command is an HCI command check if it contains advanced flags. If it does replace them with their respective values.
      If DoesItContainFlags(rCommand.sCommandInHexStr) Then
        rCommand.sCommandInHexStr = ReplaceKnownCommandFlags(rCommand.sCommandName, rCommand.sCommandInHexStr)

      End If

      If waitTimerCheckAndWait(rCommand.sCommandInHexStr) Then
        Result = SEND_RESULT.OK
        ' "return OK" in common block below
      Else

        ' USB commands are always converted as hex; there is no ASCII path here.
        Success = m_USBPort.WriteCmd(HexStringToByteArray(rCommand.sCommandInHexStr))

        If Success Then
          Result = SEND_RESULT.OK
        Else
          Result = SEND_RESULT.ERROR_USB
          ' Throws, so ERROR_USB never reaches the caller.
          Throw New EMMIException("USB ERROR: " & m_USBPort.GetErrorString() & ": OUT reset: failed")
        End If

      End If

    End If

    'Check the command type
    Select Case rCommand.eCommandType

      ' This stage also runs after a WAIT, so a WAIT command typed as a query still reads a
      ' reply.
      Case COMMAND_TYPE.EXECUTION

        ' A serial write only becomes OK here or through a passing check below; a command type
        ' not listed keeps the result from the send stage.
        Result = SEND_RESULT.OK
        'Process execution commands
      Case COMMAND_TYPE.QUERY
        'Process a Query and compare the response to the response indicated in the command
        If Me.CheckQueryResponse(rCommand.sCommandResponseInHex, _
                                 rCommand.sCommandName, _
                                 rCommand.sCommandInHexStr, _
                                 rCommand.eControlHardware) Then
          Result = SEND_RESULT.OK
        End If

      Case COMMAND_TYPE.QUERYRESULTAPPENDED

        'Performs both query and result test and returns the result in as a string

        If GetFullCommandRespond(rCommand) Then
          Result = SEND_RESULT.OK
        End If

      Case COMMAND_TYPE.RESULTONLY
        'Get a result
        If GetQueryResult(rCommand.sResultStringInHex) Then
          Result = SEND_RESULT.OK
        End If

    End Select

    Return Result

  End Function

  Private Function ReplaceKnownCommandFlags(ByVal commandName As String, ByVal CommandWithParams As String) As String


    ''''' Here we replace any advanced flags
    ''''' <F,H>  = NEXT  HEXADECIMAL 
    ''''' <F, D> = NEXT HEXADECIMAL AS DEC
    ''''' <F>    = NEXT BYTE, 

    ''''' <L,H>  = Length Hexadeciaml
    ''''' <L, D> = Length AS DEC
    ''''' <L>    = Length 

    ''''' <P,H> = PARAMETER HEXADECIMAL
    ''''' <P, D> = PARAMETER as DEC
    ''''' <P> = PARAMETER Byte Data

    ''''Replace hched byte arrary parameters

    Dim commandIDAsDec As String
    Dim commandLenAsDec As String
    Dim commandParameterAsDec As String
    Dim commandID_inHex As String
    Dim commandLen_inHex As String
    Dim commandParameter_inHex As String

    Select Case commandName

      ' The last six characters must be three hex bytes (ID, length, parameter). They fill the
      ' tags and are then cut off, so "0x<F,H><L,D>132502" becomes "0x1337". Non-hex characters
      ' there throw.
      Case gs_CommandName_LE_TxTest
        'example 0d 3A 1b 01 <F,H> <L,H> <P,H> 
        If (CommandWithParams.Length >= 6) Then
          'Replace hch low frequency byte 
          If (CommandWithParams.Contains("<F,H>") Or CommandWithParams.Contains("<L,H>") Or CommandWithParams.Contains("<P,H>") Or _
              CommandWithParams.Contains("<F,D>") Or CommandWithParams.Contains("<L,D>") Or CommandWithParams.Contains("<P,D>") Or _
              CommandWithParams.Contains("<F>") Or CommandWithParams.Contains("<L>") Or CommandWithParams.Contains("<P>")) Then

            commandID_inHex = CommandWithParams.Substring(CommandWithParams.Length - 6, 2)
            commandIDAsDec = Convert.ToInt32(commandID_inHex, 16).ToString

            commandLen_inHex = CommandWithParams.Substring(CommandWithParams.Length - 4, 2)
            commandLenAsDec = Convert.ToInt32(commandLen_inHex, 16).ToString

            commandParameter_inHex = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
            commandParameterAsDec = Convert.ToInt32(commandParameter_inHex, 16).ToString


            CommandWithParams = CommandWithParams.Replace("<F,H>", commandID_inHex) _
                             .Replace("<L,H>", commandLen_inHex) _
                             .Replace("<P,H>", commandParameter_inHex)

            CommandWithParams = CommandWithParams.Replace("<F>", commandID_inHex) _
                             .Replace("<L>", commandLen_inHex) _
                             .Replace("<P>", commandParameter_inHex)

            CommandWithParams = CommandWithParams.Replace("<F,D>", commandIDAsDec) _
                             .Replace("<L,D>", commandLenAsDec) _
                             .Replace("<P,D>", commandParameterAsDec)
          End If

          'remove the "<L,H>"  and other NO-LONGER-NEEDED tags because the dll does not need these tags
          CommandWithParams = CommandWithParams.Substring(0, CommandWithParams.Length - 6)

        End If

      ' The last two characters hold the channel in hex: "0x<F,D>27" becomes "0x39". These two
      ' characters are cut even when no tag is present.
      Case gs_CommandName_LE_RxTest
        'example 0d 3B 1f 01 <F,H> 
        If (CommandWithParams.Length >= 2) Then

          If (CommandWithParams.Contains("<F,H>") Or CommandWithParams.Contains("<F,D>") Or _
               CommandWithParams.Contains("<F>")) Then
            'Replace hch First Parameter the rx channel 
            Dim command_Ch As String
            Dim commandChAsDec As String
            command_Ch = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
            commandChAsDec = Convert.ToInt32(command_Ch, 16).ToString

            CommandWithParams = CommandWithParams.Replace("<F,H>", command_Ch)
            CommandWithParams = CommandWithParams.Replace("<F>", command_Ch)
            CommandWithParams = CommandWithParams.Replace("<F,D>", commandChAsDec)

          End If


          'remove the "<L,H>"  and other NO-LONGER-NEEDED tags because the dll does not need these tags

          CommandWithParams = CommandWithParams.Substring(0, CommandWithParams.Length - 2)

        End If

    End Select

    ' Hex byte tags are expanded before decimal ones. Each tag becomes one character, so "<H41>"
    ' and "<D65>" both give "A".
    ReplaceKnownCommandFlags_ASCIIReplace(CommandWithParams, True)
    ReplaceKnownCommandFlags_ASCIIReplace(CommandWithParams, False)


    Return CommandWithParams
  End Function

  Private Sub ReplaceKnownCommandFlags_ASCIIReplace(ByRef CommandWithParams As String, ByVal HexaDecimal_Else_Decimal As Boolean)

    Dim bytesBracketStart As Integer
    Dim bytesBracketEnd As Integer
    Dim byteInfo As String

    Dim lastBracketStart As Integer = -2
    Dim lastBracketEnd As Integer = -2

    byteInfo = "<H"
    If HexaDecimal_Else_Decimal = False Then
      byteInfo = "<D"
    End If

    ' substitute Hex bytes  <H FF> like <H043 (note: ending bracket is optional)
    bytesBracketStart = CommandWithParams.IndexOf(byteInfo)
    If bytesBracketStart > -1 Then
      bytesBracketEnd = CommandWithParams.Substring(bytesBracketStart).IndexOf(">") + bytesBracketStart
      ' Stops when no tag is left, when a tag has no closing ">", or when the same tag is found
      ' twice in a row.
      While (bytesBracketStart <> -1) And (Not ((bytesBracketEnd - bytesBracketStart) = -1)) And ((bytesBracketStart <> lastBracketStart) Or (bytesBracketEnd <> lastBracketEnd))

        Try
          ' if is replacing OK, lastBracketEnd will be checked as lastBracketStart
          ' otherwise, while loop will stop
          If CommandWithParams.Length > (bytesBracketStart + 4) Then

            Dim byteValue As String = CommandWithParams.Substring(bytesBracketStart + 2, bytesBracketEnd - bytesBracketStart - 2)
            Dim byteValueInt As Integer
            If HexaDecimal_Else_Decimal Then
              byteValueInt = Convert.ToInt32(byteValue, 16)
            Else
              byteValueInt = Convert.ToInt32(byteValue)
            End If
            ' Replace swaps every copy of the same tag at once.
            CommandWithParams = CommandWithParams.Replace(byteInfo & byteValue & ">", Chr(byteValueInt))
          End If
        Catch ex As Exception

        End Try
        lastBracketStart = bytesBracketStart
        lastBracketEnd = bytesBracketEnd
        ' The search restarts at the previous tag's position because that tag has shrunk to one
        ' character.
        bytesBracketStart = CommandWithParams.Substring(lastBracketStart).IndexOf(byteInfo) + lastBracketStart
        If bytesBracketStart > -1 Then
          bytesBracketEnd = CommandWithParams.Substring(bytesBracketStart).IndexOf(">") + bytesBracketStart
        End If
      End While
    End If

  End Sub
  ''' <summary>
  ''' Lengths must match exactly, and an uppercase "X" on either side passes that character:
  ''' "0x0E04XX" accepts "0x0E0401". The check is case-sensitive and received hex is uppercase, so
  ''' expected digits must be uppercase too. The lowercase "x" of "0x" only matches itself.
  ''' </summary>
  Private Function IfHexStringRespondsAreAcceptable(ByVal hexst1 As String, ByVal hexst2 As String) As Boolean
    Dim j As Integer
    Dim ret As Boolean = True
    If Not hexst1.Length = hexst2.Length Then
      ret = False
    Else
      For j = 0 To hexst1.Length - 1
        If (hexst1(j) = "X") Or (hexst2(j) = "X") Then
          'nops, let it pass
        ElseIf hexst1(j) <> hexst2(j) Then
          ret = False
          Exit For
        End If
      Next
    End If
    Return ret
  End Function


  ''' <summary>
  ''' Drops everything from "&lt;RESULT" to the end of the string, not only up to "&gt;":
  ''' "0x0E04010000&lt;RESULT,D,2&gt;" becomes "0x0E04010000". Nothing changes unless both
  ''' "&lt;RESULT" and a "&gt;" are present.
  ''' </summary>
  Public Shared Function RemoveResultFlag(commandString As String) As String
    Dim iStartTagBracket As Integer
    Dim iEndTagBracket As Integer


    If commandString.Contains("<RESULT") And commandString.Contains(">") Then

      ' Find the index of the start tag inthe string
      iStartTagBracket = commandString.IndexOf("<RESULT")

      ' Find the end bracket of the line 
      iEndTagBracket = commandString.IndexOf(">", iStartTagBracket)

      'get the beginning of the command result string
      Dim resultString As String = commandString.Substring(iStartTagBracket, commandString.Length - iStartTagBracket)

      ' get all characters before the <Result flag from the start of the
      commandString = commandString.Replace(resultString, "")


    End If

    Return (commandString)

  End Function

  ''' <summary>
  ''' Reads the expected response and the result template in one read. It checks the response part
  ''' and stores the rest, byte-reversed, in sResultStringInHex.
  ''' </summary>
  Private Function GetFullCommandRespond(ByRef rCommand As cOutCommands) As Boolean


    'Perform query command as defined in the command table command table
    'Replace command flags if needed
    'reset flag = False
    Dim bResult As Boolean = False
    Dim lenOfResp As Integer = 0
    Dim errorText As String = "[Empty]"
    Dim recievedString() As Byte = Nothing 'RecieveByteArray() variable

    Dim sResultFormatting As String = ""
    Dim arParamerters() As String = New String() {}

    ' extract parameters from commadRespondInHex:
    If (rCommand.sCommandResponseInHex.IndexOf("0x") = 0) Then

      If rCommand.sCommandResponseInHex.Contains("<RESULT") And rCommand.sCommandResponseInHex.Contains(">") Then
        ' Get tag from result flag
        Dim iBracket As Integer
        Dim iComma As Integer

        ' Find the index of the start tag inthe string
        Dim iStartTagBracket As Integer = rCommand.sCommandResponseInHex.IndexOf("<RESULT")

        ' Find the end bracket of the line 
        iBracket = rCommand.sCommandResponseInHex.IndexOf(">", iStartTagBracket)
        sResultFormatting = rCommand.sCommandResponseInHex.Substring(iStartTagBracket, rCommand.sCommandResponseInHex.Length - iStartTagBracket)

        'extract the first comma after <RESULT
        iComma = sResultFormatting.IndexOf(",")
        ' Keeps the text from the first comma after "<RESULT"; the leading comma is dropped
        ' below. A tag without parameters ("<RESULT>") keeps none.
        sResultFormatting = If(iComma = -1, "", sResultFormatting.Substring(iComma, sResultFormatting.Length - iComma))

        'get the end of the command result string

        If sResultFormatting.Contains(">") Then
          sResultFormatting = sResultFormatting.Remove(sResultFormatting.IndexOf(">"))
          If sResultFormatting.StartsWith(",") Then
            sResultFormatting = sResultFormatting.Remove(0, 1)
          End If
          ' Tokens are upper-cased, so "<RESULT,d,b,2>" yields D, B and 2.
          arParamerters = sResultFormatting.ToUpper.Split(","c)
        End If
      End If
      ' The tag is removed first so its text is not fed to the hex conversion and the count
      ' covers only real bytes.
      rCommand.sCommandResponseInHex = RemoveResultFlag(rCommand.sCommandResponseInHex)

      ' Calculate the length of the result string from the sum of the command response hex string  + the response string
      Dim byteArr() As Byte = HexStringToByteArray(rCommand.sCommandResponseInHex + rCommand.sResultStringInHex.Replace("0x", ""))
      ' For example, a 6-byte expected response and a 2-byte template make lenOfResp 8, which
      ' leaves 2 result bytes.
      lenOfResp = byteArr.Length

    Else
      Dim ReplacedQryAscii As String
      ReplacedQryAscii = ReplaceKnownCommandFlags(rCommand.sCommandName, rCommand.sCommandResponseInHex)
      Dim Byt() As Byte = AsciStringToByteArray(ReplacedQryAscii + rCommand.sResultStringInHex.Replace("0x", ""))
      lenOfResp = 0
      ' The reply is parsed against the expected text with its byte tags filled in.
      ReplaceKnownCommandFlags_ASCIIReplace(rCommand.sCommandResponseInHex, True)
      ReplaceKnownCommandFlags_ASCIIReplace(rCommand.sCommandResponseInHex, False)
    End If

    Try


      If rCommand.eControlHardware = CONTROL_HARDWARE.HW_RS232 Then
        If m_CommPort.Read(lenOfResp, True) <> -1 Then
          recievedString = m_CommPort.InputStream()
        End If

      ElseIf rCommand.eControlHardware = CONTROL_HARDWARE.HW_USB Then

        If m_USBPort.GetCmdCompleteEvent(recievedString) = False Then
          Throw New Exception("USB could not get command complete event")
        End If
      End If


      'Compare the Result Bytes
      'Conver hex to string for transmitted bytes if nessesary
      If (rCommand.sCommandResponseInHex.IndexOf("0x") = 0) Then

        If IfHexStringRespondsAreAcceptable(rCommand.sCommandResponseInHex, errorText) Then
          rCommand.sCommandResponseInHex = RemoveResultFlag(rCommand.sCommandResponseInHex)
        End If

        ' determine the hex string length in bytes
        Dim lenOfcmdRcceived As Integer = HexStringToByteArray(rCommand.sCommandResponseInHex).Length
        ' Holds only the response part of the reply; bytes from lenOfcmdRcceived onward are the
        ' result.
        Dim recievedResult(lenOfcmdRcceived - 1) As Byte
        Array.Copy(recievedString, recievedResult, lenOfcmdRcceived)

        If recievedString(0) <> 255 Then
          errorText = ByteArrayToHexString(recievedResult)
        End If
        sDebugModeLastReceived = errorText

        If IfHexStringRespondsAreAcceptable(rCommand.sCommandResponseInHex, errorText) Then
          'seek result code and put the result as formated

          ' set default result formatting parameters
          Dim resultFormat = Format.Hexadecimal
          Dim resultEdian = Endian.Little
          Dim resultLen As Integer = 4

          ' if any formatting paramters at  <result,>
          If arParamerters.Length > 0 Then
            ' Each token takes the first test it meets, in the order H, D, L, B. Otherwise it is
            ' read as a length, with "#" skipped and unparsable tokens ignored.
            For Each param As String In arParamerters
              If param.Contains("H") Or param.Contains("HEX") Then
                resultFormat = Format.Hexadecimal
              ElseIf param.Contains("D") Or param.Contains("DEC") Then
                resultFormat = Format.Dec
              ElseIf param.Contains("L") Or param.Contains("LITTLE") Then
                resultEdian = Endian.Little
              ElseIf param.Contains("B") Or param.Contains("BIG") Then
                resultEdian = Endian.Big
              Else
                Try
                  If param.Contains("#") Then
                    Continue For
                  End If
                  resultLen = Integer.Parse(param)
                Catch ex As Exception
                  'do nothing and continue
                End Try
              End If
            Next
          End If

          bResult = True

          'make a copy of result bytes which start from lenOfcmdRcceived
          Dim recievedResult_withLE(lenOfResp - lenOfcmdRcceived - 1) As Byte
          Array.Copy(recievedString, lenOfcmdRcceived, recievedResult_withLE, 0, lenOfResp - lenOfcmdRcceived)
          'added little endian to big endian to reshape the display order

          rCommand.sResultStringInHex = BitConverter.ToString(LittleEndianToBigEndian(recievedResult_withLE), 0, lenOfResp - lenOfcmdRcceived)

        End If
      Else
        errorText = ByteArrayToAsciString(recievedString)
        sDebugModeLastReceived = errorText
        rCommand.sResultStringInHex = checkFullCommandResponseAgainstTree(rCommand.sCommandResponseInHex, errorText, CommandLineInterface.Endian.Little)
        bResult = True

      End If

    Catch tcex As GenericException
      'Replace all parameters with actual names
      Dim sCommandName As String = tcex.Message
      sCommandName = sCommandName.Replace("<INTERFACE>", "HCI")
      sCommandName = sCommandName.Replace("<COMMANDNAME>", convertToReadableCommandName(rCommand.sCommandName))
      sCommandName = sCommandName.Replace("<SENT>", rCommand.sCommandInHexStr)
      Throw New TestCaseException(sCommandName)

    Catch ex As Exception
      Dim ErrorMessage As String
      ErrorMessage = vbNewLine & "Command:  " & rCommand.sCommandName
      ErrorMessage = ErrorMessage & vbNewLine & "Sent:     " & rCommand.sCommandInHexStr
      ErrorMessage = ErrorMessage & vbNewLine & "Expected: " & rCommand.sCommandResponseInHex
      ErrorMessage = ErrorMessage & vbNewLine & "Received: " & errorText
      Throw New TestCaseException("OUT: ERROR: Getting OUT's HCI response: failed." & "[" & ex.Message & "]" & vbNewLine & ErrorMessage)
    End Try

    Return bResult

  End Function
  ''' <summary>
  ''' Returns True or throws. A mismatch or a missing reply throws, except that an empty expected
  ''' string accepts anything.
  ''' </summary>
  Public Function CheckQueryResponse(ByVal checkstr As String, ByVal sCommandName As String, ByVal sCommandInHexStr As String, ByVal eControlHardware As CONTROL_HARDWARE) As Boolean
    ''''' CheckQueryResponse

    ''''' the call to read bytes is a blocking READ..
    ''''' IT MEANS THAT IN LOOK FOR OUT RESPONSE.  A SETTING IS THE NUMBER OF TIME TO LOOK
    ''''' This means that as soon as the response is Big  bytes the block READ_Response  call will return  .
    ''''' the block function, when it returns either means that  the number of big expected bytes are already at the port or that
    ''''' the block is returned anyway before the expected big number of bytes or out of time.

    Dim bResult As Boolean = False
    Dim lenOfResp As Integer = 0
    Dim errorText As String = "[Empty]"


    ' compare the Result Bytes

    ' optional convert hex  to string
    If (checkstr.IndexOf("0x") = 0) Then
      ' In hex mode the read waits for exactly as many bytes as the expected response holds.
      lenOfResp = HexStringToByteArray(checkstr).Length
    Else
      Dim ReplacedQryAscii As String
      ReplacedQryAscii = ReplaceKnownCommandFlags(sCommandName, checkstr)
      Dim Byt() As Byte = AsciStringToByteArray(ReplacedQryAscii)
      lenOfResp = 0
      ' The reply is compared with the expected text with its byte tags filled in.
      ReplaceKnownCommandFlags_ASCIIReplace(checkstr, True)
      ReplaceKnownCommandFlags_ASCIIReplace(checkstr, False)
    End If
    Try

      'Define RecieveByteArray() variable
      Dim RecieveByteArray() As Byte = Nothing

      If eControlHardware = CONTROL_HARDWARE.HW_RS232 Then
        'Return first byte to indicate that data is available or not
        '1 1 = OK
        '1 0 = Empty
        '0 = Nothing
        'Read byte 2
        If m_CommPort.Read(lenOfResp, True) <> -1 Then
          RecieveByteArray = m_CommPort.InputStream()
        End If

      ElseIf eControlHardware = CONTROL_HARDWARE.HW_USB Then

        If m_USBPort.GetCmdCompleteEvent(RecieveByteArray) = False Then
          Throw New Exception("USB could not get command complete event")
        End If

      End If

      If (checkstr.IndexOf("0x") = 0) Then
        'Compare the Result Bytes
        'Conver hex to string for transmitted bytes if nessesary


        If (RecieveByteArray(0) <> 255) Then
          errorText = ByteArrayToHexString(RecieveByteArray)
        End If

        sDebugModeLastReceived = errorText

        If IfHexStringRespondsAreAcceptable(checkstr, errorText) Then
          bResult = True
        Else
          Throw New Exception
        End If

      Else
        'Simply check that the string in the response occurs in the 
        errorText = ByteArrayToAsciString(RecieveByteArray)
        sDebugModeLastReceived = errorText

        ' An ASCII reply passes if it contains the expected text anywhere.
        If errorText.Contains(checkstr) Then
          bResult = True
        Else
          Throw New Exception
        End If
      End If

    Catch ex As Exception
      Dim ErrorMessage As String
      ErrorMessage = vbNewLine & "Command:  " & sCommandName
      ErrorMessage = ErrorMessage & vbNewLine & "Sent:     " & sCommandInHexStr
      ErrorMessage = ErrorMessage & vbNewLine & "Expected: " & checkstr
      ErrorMessage = ErrorMessage & vbNewLine & "Received: " & errorText
      ' An empty expected string accepts any reply, even a failed read; errorText is still kept
      ' for the log.
      If checkstr.Length = 0 Then
        ' allow User to use empty string to say expected:"[Empty]"
        bResult = True
        sDebugModeLastReceived = errorText
      Else
        Throw New Exception("OUT: ERROR: Getting OUT's HCI response: failed." & "[" & ex.Message & "]" & vbNewLine & ErrorMessage)
      End If
    End Try

    Return bResult

  End Function

  ''' <summary>
  ''' An empty array gives Nothing rather than "0x"; {&amp;H0E, &amp;H04} gives "0x0E04".
  ''' </summary>
  Private Function ByteArrayToHexString(ByRef ar() As Byte) As String
    If ar.Length = 0 Then
      Return Nothing
    End If

    Dim s As String = "0x"
    Dim i As Short
    For i = 0 To ar.Length - 1
      s = s & (ar(i).ToString("X2"))
    Next i

    Return s
  End Function

  ''' <summary>
  ''' Reads from the serial port only, whatever the command's interface. resultstr is both the
  ''' template that sets the byte count and the output. Returns False only when the read returns
  ''' -1.
  ''' </summary>
  Public Function GetQueryResult(ByRef resultstr As String) As Boolean
    ''''' the call to read bytes is a blocking READ..
    ''''' IT MEANS THAT IN LOOK FOR OUT RESPONSE.  A SETTING IS THE NUMBER OF TIME TO LOOK
    ''''' This means that as soon as the response is Big  bytes the block READ_Response  call will return  .
    ''''' the block function, when it returns either means that  the number of big expected bytes are already at the port or that
    ''''' the block is returned anyway before the expected big number of bytes or out of time.
    'qresultstring is a result

    Dim bResult As Boolean = False

    ' optional convert hex  to string
    Dim lenOfResp As Integer = HexStringToByteArray(resultstr).Length

    Try

      If (m_CommPort.Read(lenOfResp, True) <> -1) Then

        'Define RecieveByteArray() variable
        Dim RecieveByteArray() As Byte = Nothing

        '1 1 = OK
        '1 0 = Empty
        '0 = Nothing
        'Read byte 2
        RecieveByteArray = m_CommPort.InputStream

        If (RecieveByteArray(0) = 255) Then
          'Return empty
          resultstr = "[Empty]"
        Else
          'Return result
          resultstr = BitConverter.ToString(Me.LittleEndianToBigEndian(RecieveByteArray), 0, lenOfResp)
        End If

        sDebugModeLastReceived = resultstr

        bResult = True
      End If

    Catch ex As Exception

      ' Every failure, including a reply shorter than the template, is reported as a time-out,
      ' and the caught message is not kept.
      Throw New Exception("Query Result error  - time out ")

    End Try

    Return bResult

  End Function

  ''' <summary>
  ''' Builds a new array and leaves the input unchanged; an empty input gives an empty array.
  ''' </summary>
  Public Function LittleEndianToBigEndian(ByVal litEndian() As Byte) As Byte()
    Dim i As Integer = 0
    Dim len As Integer = litEndian.Length - 1
    Dim bigEndian(len) As Byte
    For i = 0 To len
      bigEndian(len - i) = litEndian(i)

    Next i
    Return bigEndian

  End Function

#End Region


#Region "Close all ports and save configuration"

  ''' <summary>
  ''' True closes only USB, and False closes only the serial port. Errors are swallowed; if Close
  ''' throws, the field keeps the old object.
  ''' </summary>
  Public Shared Sub Uninitialize(ByVal USBOnly As Boolean)

    'This method will close all resources used at during initialize
    Try

      'close just USB if need be

      If USBOnly = True Then

        If Not (m_USBPort Is Nothing) Then

          m_USBPort.Close()
          m_USBPort = Nothing

        End If

        Return
      End If

      'Close RS232 if used.
      If Not (m_CommPort Is Nothing) Then

        m_CommPort.Close()
        m_CommPort = Nothing

      End If

    Catch ex As Exception

    End Try

  End Sub
#End Region

#Region "UoUninitialize ALL Ports"
  ''' <summary>
  ''' Closes USB first, then serial.
  ''' </summary>
  Public Shared Sub Uninitialize()

    'This method will close all resources used during initialize of both RS232 and USB

    'CLOSE USB
    Uninitialize(True)

    'Close RS232 if used.
    Uninitialize(False)


  End Sub
#End Region


#Region "Add Send/Recieve/Expected to the Log"
  ''' <summary>
  ''' Call after the exchange: the Received line shows sDebugModeLastReceived, which holds the
  ''' last reply read by any command.
  ''' </summary>
  Public Function AddMessageAndResponseToLog(ByRef rCommand As cOutCommands) As Boolean
    Dim AddedOK As Boolean

    AddedOK = AddDetailLogEntry(convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(rCommand.eControlHardware.ToString()) & ": " & _
      rCommand.sCommandName & ": Send: " & rCommand.sCommandInHexStr)

    AddedOK = AddDetailLogEntry(convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(rCommand.eControlHardware.ToString()) & ": " & _
      rCommand.sCommandName & ": Expected: " & rCommand.sCommandResponseInHex) And AddedOK

    AddedOK = AddDetailLogEntry(convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(rCommand.eControlHardware.ToString()) & ": " & _
      rCommand.sCommandName & ": Received: " & sDebugModeLastReceived) And AddedOK


    Return AddedOK
  End Function

  ''' <summary>
  ''' ChDir changes the whole process's current directory and sits outside the Try, so a bad path
  ''' throws to the caller. The log file name is relative to that directory, and only IOException
  ''' is swallowed.
  ''' </summary>
  Private Function AddDetailLogEntry(ByVal TextToAdd As String) As Boolean
    'err= AddDetailLogEntry("Any text") --->added any text to the log
    'errPerl = AddDetailLogEntry("undef")  ----> an error is thrown by Perl Script

    ChDir(gsEdrErrorLogPath)
    Try
      Dim nowTimeAsString = String.Format("{0:yyyyMMMdd,HH:mm:ss}", DateTime.Now)
      Dim fileName As String = "LorroTro.BluetoothRFTestSolution.System.Log"
      Dim logFile As StreamWriter
      logFile = File.AppendText(fileName)
      logFile.WriteLine("{0} {1}", nowTimeAsString, TextToAdd)
      logFile.Flush()
      logFile.Close()
    Catch ex As IOException
      ' File can not be opened
    End Try

    Return True
  End Function
#End Region

  ''' <summary>
  ''' Shared by every instance, so only one wait can be tracked at a time.
  ''' </summary>
  Private Shared waitTimer As System.Timers.Timer
  Private Shared waitTimerElapsed As Boolean = False
  Private Shared Function waitTimerCheckAndWait(ByVal sendCommand As String) As Boolean

    'if no WAIT flag is present return "no wait timer" to call using this function
    If Not (sendCommand.Contains("<WAIT,") And sendCommand.Contains(">")) Then
      Return False
    End If

    'if it's a WAIT command keep interpreting it.
    'we look for a timeout delay in seconds between <WAIT, and >
    'strip the WAIT bracket out of the command and set local sendCommand to only values before the right alligator "<WAIT_,XX>"
    sendCommand = sendCommand.Substring(0, sendCommand.IndexOf(">") + 1)

    Dim WaitTime As String = ""
    'cut off end bracket to isolate string between commas.
    WaitTime = sendCommand.Replace("<WAIT,", "").Replace(">", "")
    Dim WaitTimeInt As Integer = 0

    'wait timer elapsed defaults to false and is only set to true (impacting waitOnTimer) DownStream 
    waitTimerElapsed = False


    If Integer.TryParse(WaitTime, WaitTimeInt) Then
      ' A wait of 0 s is done at once; the timer takes only a positive interval.
      If WaitTimeInt = 0 Then Return True
      'CREATE timer object in non-UI Thread with no action according to SDK doc:http://msdn.microsoft.com/en-us/library/system.timers.timer(v=vs.80).aspx
      waitTimer = New System.Timers.Timer(WaitTimeInt * 1000)
      ' Fires once; on elapse Enabled turns False, which is what waitOnTimer polls for.
      waitTimer.AutoReset = False
      waitTimer.Start()


      Return waitOnTimer()

    Else
      Throw New OUTException("HCI: Error: Failed to parse the Wait flag. Integer expected." & vbNewLine & "Command: " & sendCommand & vbNewLine & "Value: " & WaitTime)
    End If
  End Function

  Private Shared Function waitOnTimer() As Boolean

    ' Polled once a second, so the real wait can run up to about a second past the interval.
    Do Until waitTimerElapsed = True Or waitTimer.Enabled = False
      ' check every second, if timer is done.
      Threading.Thread.Sleep(1000)
    Loop

    waitTimer.Enabled = False
    waitTimerElapsed = True
    Return True
  End Function

  Private Shared Function DoesItContainResultFlag(ByVal CommandWithParams As String) As Boolean

    '<result,#>     return number of unread byte
    DoesItContainResultFlag = False

    If CommandWithParams.Contains("<RESULT,#>") Or CommandWithParams.Contains("<RESULT,") Then
      DoesItContainResultFlag = True
    End If

    Return DoesItContainResultFlag

  End Function

End Class
