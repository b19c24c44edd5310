' Stands in for the device under test (OUT): a Bluetooth controller in test mode, reached
' - on a serial port ("serial <device>", the far end of a socat pty pair): serial HCI (H4 command
'   packets 01 ..., answered by 04 + Command Complete), two-wire 16-bit words (most significant
'   byte first) and EMMI text lines ending in CR LF, told apart by each message's first two bytes;
' - through the command-line tools the library starts: btcli ("btcli", a session on stdin),
'   adb ("adb shell" session, "adb shell <command>", "adb devices", "adb kill-server") and
'   BlueZ hcitool ("hcitool cmd <ogf> <ocf> [parameters]"); stubs/bin/btcli, adb and hcitool run these.
' Every command succeeds. LE Test End reports the packets received since the LE (Enhanced)
' Receiver Test started, one per 625 us, as from a tester sending a packet every 625 us. That start
' time is kept in a state file ($OUTSIM_STATE, else outsim.state in the temp folder), as each tool
' call is a new process.
Imports System.IO
Imports System.Text

Module OutSimulator

    Private ReadOnly StatePath As String = If(Environment.GetEnvironmentVariable("OUTSIM_STATE"), Path.Combine(Path.GetTempPath(), "outsim.state"))

    Function Main(ByVal args As String()) As Integer
        Select Case If(args.Length > 0, args(0), "")
            Case "serial" : ServeSerial(args(1))
            Case "btcli" : RunSession(AddressOf Btcli, "btcli: OUT simulator ready")
            Case "adb" : Return Adb(args.Skip(1).ToArray())
            Case "hcitool" : Console.Write(Hcitool(args.Skip(1).ToArray()))
            Case Else
                Console.Error.WriteLine("usage: OutSimulator serial <device> | btcli | adb <arguments> | hcitool cmd <ogf> <ocf> [parameters]")
                Return 2
        End Select
        Return 0
    End Function

#Region "Controller"
    ''' <summary>
    ''' Runs one HCI command and returns its Command Complete event (event code, length, parameters).
    ''' </summary>
    Function CommandComplete(ByVal opcode As Integer, ByVal parameters As Byte()) As Byte()
        Dim evt As New List(Of Byte) From {1, CByte(opcode And &HFF), CByte(opcode >> 8), 0}
        Select Case opcode
            Case &H201D, &H2033 : StartReceiverTest()    ' LE (Enhanced) Receiver Test
            Case &HC03, &H201E, &H2034 : StopTest()     ' Reset, LE (Enhanced) Transmitter Test
            Case &H201F                                  ' LE Test End: Num_Packets, little endian
                Dim count As Integer = Math.Min(EndTest(), &HFFFF)
                evt.AddRange({CByte(count And &HFF), CByte(count >> 8)})
        End Select
        evt.InsertRange(0, {&HE, CByte(evt.Count)})
        Return evt.ToArray()
    End Function

    ''' <summary>
    ''' Two-wire: bits 15-14 command (0 reset/setup, 1 receiver test, 2 transmitter test, 3 test
    ''' end). Answers status 0x0000, or for test end 0x8000 Or the packet count (15 bits).
    ''' </summary>
    Function TwoWire(ByVal word As Integer) As Integer
        Select Case word >> 14
            Case 0 : If word = 0 Then StopTest()
            Case 1 : StartReceiverTest()
            Case 2 : StopTest()
            Case 3 : Return &H8000 Or Math.Min(EndTest(), &H7FFF)
        End Select
        Return 0
    End Function

    Function Emmi(ByVal line As String) As String
        Select Case line.Trim().ToLower()
            Case "reset", "ble_reset" : StopTest()
            Case "switch on", "switch off", "testmode", "ble_test_prepare"
            Case Else : Return "ERROR"
        End Select
        Return "OK"
    End Function

    Sub StartReceiverTest()
        File.WriteAllText(StatePath, DateTime.UtcNow.Ticks.ToString())
    End Sub

    Sub StopTest()
        File.WriteAllText(StatePath, "")
    End Sub

    ''' <summary>
    ''' Packets received since the receiver test started (0 when none runs); ends the test.
    ''' </summary>
    Function EndTest() As Integer
        Dim started As String = If(File.Exists(StatePath), File.ReadAllText(StatePath).Trim(), "")
        StopTest()
        If started = "" Then Return 0
        Return CInt(Math.Min((DateTime.UtcNow.Ticks - CLng(started)) \ 6250, Integer.MaxValue))
    End Function
#End Region

#Region "Serial port"
    Sub ServeSerial(ByVal device As String)
        ' Separate read and write streams: Mono's FileStream, on a device it cannot seek, writes
        ' back the bytes that sit in its read buffer along with the next write.
        Using port As New FileStream(device, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1),
              output As New FileStream(device, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
            Do
                Dim head As Byte() = ReadBytes(port, 2)
                Dim answer As Byte()
                If head(0) = 1 Then
                    ' H4 command packet: 01, opcode (low, high), parameter length, parameters
                    Dim rest As Byte() = ReadBytes(port, 2)
                    Dim evt As Byte() = CommandComplete(head(1) Or (CInt(rest(0)) << 8), ReadBytes(port, rest(1)))
                    answer = New Byte() {4}.Concat(evt).ToArray()
                ElseIf head.All(Function(b) b >= &H20 AndAlso b < &H7F) Then
                    ' EMMI text line
                    Dim line As New List(Of Byte)(head)
                    While line(line.Count - 1) <> 10
                        line.Add(ReadBytes(port, 1)(0))
                    End While
                    answer = Encoding.ASCII.GetBytes(Emmi(Encoding.ASCII.GetString(line.ToArray())) & vbCrLf)
                Else
                    Dim word As Integer = TwoWire((CInt(head(0)) << 8) Or head(1))
                    answer = New Byte() {CByte(word >> 8), CByte(word And &HFF)}
                End If
                output.Write(answer, 0, answer.Length)
                output.Flush()
            Loop
        End Using
    End Sub

    Function ReadBytes(ByVal port As Stream, ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = port.Read(data, done, count - done)
            If n = 0 Then Throw New EndOfStreamException()
            done += n
        End While
        Return data
    End Function
#End Region

#Region "Command-line tools"
    ''' <summary>
    ''' Answers each stdin line with handler's output until stdin ends or "exit".
    ''' </summary>
    Sub RunSession(ByVal handler As Func(Of String(), String), ByVal banner As String)
        If banner <> "" Then Console.WriteLine(banner)
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing AndAlso line.Trim() <> "exit"
            Dim words As String() = line.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length > 0 Then Console.Write(handler(words))
            line = Console.ReadLine()
        End While
    End Sub

    Function Btcli(ByVal words As String()) As String
        Dim opcode As Integer
        Dim name As String
        Select Case words(0)
            Case "r" : opcode = &HC03 : name = "reset"
            Case "sef" : opcode = &HC05 : name = "set_event_filter"
            Case "wse" : opcode = &HC1A : name = "write_scan_enable"
            Case "edutm" : opcode = &H1803 : name = "enable_device_under_test_mode"
            Case "lett" : opcode = &H201E : name = "le_transmitter_test"
            Case "lert" : opcode = &H201D : name = "le_receiver_test"
            Case "lete" : opcode = &H201F : name = "le_test_end"
            Case Else : Return words(0) & ": unknown command" & vbLf
        End Select
        Dim evt As Byte() = CommandComplete(opcode, New Byte() {})
        Dim text As String = name & If(evt(5) = 0, " success", " failed")
        If opcode = &H201F Then text &= " num_packets:0x" & (evt(6) Or (CInt(evt(7)) << 8)).ToString("X4")
        Return text & vbLf
    End Function

    Function Adb(ByVal args As String()) As Integer
        Select Case If(args.Length > 0, args(0), "")
            Case "devices" : Console.Write("List of devices attached" & vbLf & "OUTSIM01" & vbTab & "device" & vbLf & vbLf)
            Case "kill-server", "start-server"
            Case "shell"
                If args.Length > 1 Then
                    Console.Write(Shell(String.Join(" ", args.Skip(1)).Split(" "c)))
                Else
                    RunSession(AddressOf Shell, "")
                End If
            Case Else
                Console.Error.WriteLine("adb: unknown command " & String.Join(" ", args))
                Return 1
        End Select
        Return 0
    End Function

    Function Shell(ByVal words As String()) As String
        If words(0) = "hcitool" Then Return Hcitool(words.Skip(1).ToArray())
        Console.Error.WriteLine("sh: " & words(0) & ": not found")
        Return ""
    End Function

    ''' <summary>
    ''' "hcitool cmd 8 1F": prints the command and its event, e.g.
    ''' "&lt; HCI Command: ogf 0x08, ocf 0x001f, plen 0" / "&gt; HCI Event: 0x0e plen 6" / "  01 1F 20 00 A0 05".
    ''' </summary>
    Function Hcitool(ByVal args As String()) As String
        If args.Length < 3 OrElse args(0) <> "cmd" Then Return "Usage: hcitool cmd <ogf> <ocf> [parameters]" & vbLf
        Dim ogf As Integer = Convert.ToInt32(args(1), 16)
        Dim ocf As Integer = Convert.ToInt32(args(2), 16)
        Dim parameters As Byte() = args.Skip(3).Select(Function(a) Convert.ToByte(a, 16)).ToArray()
        Dim evt As Byte() = CommandComplete((ogf << 10) Or ocf, parameters)
        Dim text As String = String.Format("< HCI Command: ogf 0x{0:x2}, ocf 0x{1:x4}, plen {2}", ogf, ocf, parameters.Length) & vbLf
        If parameters.Length > 0 Then text &= "  " & HexBytes(parameters) & vbLf
        text &= String.Format("> HCI Event: 0x{0:x2} plen {1}", evt(0), evt(1)) & vbLf
        Return text & "  " & HexBytes(evt.Skip(2)) & vbLf
    End Function

    Function HexBytes(ByVal bytes As IEnumerable(Of Byte)) As String
        Return String.Join(" ", bytes.Select(Function(b) b.ToString("X2")))
    End Function
#End Region

End Module
