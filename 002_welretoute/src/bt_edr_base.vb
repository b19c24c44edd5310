' Shared helpers for the Bluetooth RF tests: combining verdicts, setting up the analyzer and
' reading its traces, building bit strings and the 64-bit sync word, formatting numbers, loading
' OUT parameter files and turning tester result strings into numbers. The analyzer routines work
' on an ISignalAnalyzer the caller passes in, and they leave its reference level, attenuation and
' sweep mode changed, so callers run them before applying their own measurement settings.
' CalculateSyncWord is built on the binary-string and bit-array converters further down. Several
' methods report failure through a Boolean return plus a ByRef message, many of them taken from
' the constants file.
Imports System.IO
Imports _welreto.ute.SpectrumAnalyzerBase
Imports _welreto.ute.SignalGeneratorBase

Partial Public Class bt_edr_base

    ''' <summary>
    ''' Combines two verdicts into one overall verdict
    ''' </summary>
    Public Shared Function Verdict_Combine(item1 As Verdict, item2 As Verdict) As Verdict
        ' NONE works as an empty value: combining it with anything returns the other verdict, so a
        ' running total can start at NONE. After that, the checks run in priority order. Two
        ' PASSes give PASS; otherwise INCONCLUSIVE outranks FAIL, FAIL outranks ERR, and ERR
        ' outranks NOTApplicable. Example: PASS with NOTApplicable passes every earlier check and
        ' returns NOTApplicable, and FAIL with INCONCLUSIVE returns INCONCLUSIVE.
        If item1 = Verdict.NONE Then
            Return item2
        End If
        If item2 = Verdict.NONE Then
            Return item1
        End If
        If item1 = Verdict.PASS And item2 = Verdict.PASS Then
            Return Verdict.PASS
        End If
        If item1 = Verdict.INCONCLUSIVE Or item2 = Verdict.INCONCLUSIVE Then
            Return Verdict.INCONCLUSIVE
        End If
        If item1 = Verdict.FAIL Or item2 = Verdict.FAIL Then
            Return Verdict.FAIL
        End If
        If item1 = Verdict.ERR Or item2 = Verdict.ERR Then
            Return Verdict.ERR
        End If
        If item1 = Verdict.NOTApplicable Or item2 = Verdict.NOTApplicable Then
            Return Verdict.NOTApplicable
        End If
    End Function

    Public Shared Function FrequencyUnderTest(Test As TestType, Channel As TestFrequency, ByRef TxFrequency As Double, ByRef RxFrequency As Double) As Boolean
    End Function

    Public Shared Function ValidHexNumber(AString As String) As Boolean
        ' A 0x or 0X prefix is dropped only when more characters follow it. So '0x1F' is checked
        ' as '1F', while '0x' alone keeps its 'x' and fails. The number of digits is not checked,
        ' and an empty string passes because the loop never runs.
        If Len(AString) > 2 AndAlso (Left(AString, 2) = "0x" Or Left(AString, 2) = "0X") Then
            AString = Right(AString, Len(AString) - 2)
        End If
        For i As Integer = 1 To Len(AString)
            Select Case Mid(AString, i, 1)
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", _
                     "a", "b", "c", "d", "e", "f", "A", "B", "C", "D", "E", "F"
                Case Else
                    Return False
            End Select
        Next
        Return True
    End Function

    Public Shared Function GetReferenceLevel(ByRef SA As ISignalAnalyzer, TxFreq As Integer, ByRef RefLevel As Double, RefLevelOffset As Double, ByRef ErrorMessage As String) As Boolean
        ' The analyzer is set to zero span at the transmit frequency, which gives power against
        ' time, and starts from a fixed reference level of 20 with free-run triggering, so one
        ' sweep catches whatever the device is sending.
        SA.CenterFrequency = TxFreq
        SA.FrequencySpan = 0
        SA.ReferenceLevelOffset = RefLevelOffset
        SA.ReferenceLevel = 20
        SA.SweepTime = 2
        SA.ResolutionBandwidth = 3
        SA.VideoBandwidth = 3
        SA.TraceType(1) = TraceMode.tmCLEARWRITE
        SA.TriggerType = SaTriggerType.ttFREE_RUN
        SA.Sweep(1)
        SA.MarkerToPeak(1)
        Dim dPeak As Double = SA.MarkerAmplitude(1)
        ' A first peak above 30 is taken as clipped at the starting level, so the level is lifted
        ' to the peak plus 5 and the sweep is repeated before the final pass.
        If dPeak > 30 Then
            SA.ReferenceLevel = dPeak + 5
            SA.Sweep(1)
            SA.MarkerToPeak(1)
            dPeak = SA.MarkerAmplitude(1)
        End If
        ' Every path ends with one more sweep at the peak plus 5, and RefLevel is the new peak
        ' plus 5. Example: a first peak of 10 gives a level of 15; if the resweep peaks at 9.8,
        ' RefLevel is 14.8. A RefLevel of -45 or less, meaning a last peak of -50 or less, is
        ' reported as the device not transmitting.
        SA.ReferenceLevel = dPeak + 5
        SA.Sweep(1)
        SA.MarkerToPeak(1)
        dPeak = SA.MarkerAmplitude(1)
        RefLevel = dPeak + 5
        If RefLevel <= -45 Then
            ErrorMessage = " Reference measurement is below the limit. Please ensure that the device is transmitting."
            Return False
        End If
        ErrorMessage = "No error"
        Return True
    End Function

    Public Shared Function SetReferenceLevel(ByRef SA As ISignalAnalyzer, ByRef RefLevel As Double, ByRef ErrorMessage As String) As Boolean
        ' Continuous sweeping is stopped so that Sweep(2) and the marker read give a settled peak.
        ' When the peak comes within 5 of the current reference level, the level is lifted to the
        ' peak plus 15 and ten sweeps are taken before the peak is read again.
        SA.SweepContinuous = False
        SA.Sweep(2)
        SA.MarkerToPeak(1)
        Dim dPeak As Double = SA.MarkerAmplitude(1)
        Dim dCurrentRefLevel As Double = SA.ReferenceLevel
        If dPeak > dCurrentRefLevel - 5 Then
            SA.ReferenceLevel = dPeak + 15
            SA.Sweep(10)
            SA.MarkerToPeak(1)
            dPeak = SA.MarkerAmplitude(1)
        End If
        ' The new level is the peak truncated to a multiple of 10 toward zero, plus 20. CLng
        ' rounds first and \ divides toward zero: -23.4 becomes -23, -23 \ 10 is -2, so the level
        ' is 0; 7.6 becomes 8, 8 \ 10 is 0, so the level is 20. RefLevel is read back from the
        ' analyzer, and the method returns True on every path.
        SA.ReferenceLevel = (CLng(dPeak) \ 10 + 2) * 10
        RefLevel = SA.ReferenceLevel
        ErrorMessage = "No error"
        Return True
    End Function

    Public Shared Function fnSetRFAttenuation(ByRef SA As ISignalAnalyzer, iPowerClass As Integer, dRBW_MHz As Double, dMin_MeasurementPower_dBm As Double) As Boolean
        Dim bOptimal As Boolean = True
        ' The caller's reference-level offset is saved here and restored at the end, because the
        ' peak search runs with an offset of 0 and Reset is called before the final settings are
        ' applied.
        Dim dRefLevelOffset As Double = SA.ReferenceLevelOffset
        SA.RefFrequency(REFERENCE_FREQUENCY_MODE_SA)
        SA.CenterFrequency = 2441
        SA.FrequencySpan = 100
        SA.ReferenceLevel = ute.dRefLevel
        SA.ReferenceLevelOffset = 0
        SA.TraceDetector(1) = SpectrumAnalyzerDetector.MAX_PEAK
        SA.TraceType(1) = TraceMode.tmMAXHOLD
        SA.SweepTime = 3
        SA.SweepContinuous = False
        SA.Sweep(1)
        SA.MarkerToPeak(1)
        Dim dPeak As Double = SA.MarkerAmplitude(1)
        ' The attenuation is the amount by which the peak exceeds the analyzer's optimal mixer
        ' level, rounded up to a multiple of 5. Example: a peak of 3 with an optimal level of -10
        ' gives 13 / 5 = 2.6, ceiling 3, so 15. CheckRFAttValue then adjusts the value to one the
        ' analyzer accepts.
        Dim dRFAttenuation As Double = Math.Ceiling((dPeak - SA.OptimalMixelPowerLevel) / 5) * 5
        dRFAttenuation = SA.CheckRFAttValue(dRFAttenuation)
        ' The attenuation must exceed the peak by at least 10. If it does not, it becomes the peak
        ' plus 15 and the result is flagged as not optimal. Example: a value of 15 against a peak
        ' of 8 fails, because 15 - 10 is below 8, and it becomes 23 before the second
        ' CheckRFAttValue.
        If dRFAttenuation - 10 < dPeak Then
            dRFAttenuation = 15 + dPeak
            bOptimal = False
        End If
        dRFAttenuation = SA.CheckRFAttValue(dRFAttenuation)
        ' The upper cap comes from the analyzer for the given resolution bandwidth and minimum
        ' measurement power. The floor at 0 stops a low peak from producing a negative setting.
        If dRFAttenuation > SA.MaximumRFAttenuation(dRBW_MHz, dMin_MeasurementPower_dBm) Then
            dRFAttenuation = SA.MaximumRFAttenuation(dRBW_MHz, dMin_MeasurementPower_dBm)
        End If
        If dRFAttenuation < 0 Then
            dRFAttenuation = 0
        End If
        ' Reset comes before the reference frequency, attenuation and offset are applied, so those
        ' three are the settings this method leaves in place. The center, span, trace and
        ' sweep-time values used for the search are not set again.
        SA.SweepContinuous = True
        SA.Reset()
        SA.RefFrequency(REFERENCE_FREQUENCY_MODE_SA)
        SA.RfAttenuation = dRFAttenuation
        SA.ReferenceLevelOffset = dRefLevelOffset
        ' False means the headroom rule replaced the computed attenuation. Clamping to the maximum
        ' or to 0 alone does not change the result.
        Return bOptimal
    End Function

    Public Shared Function AnalyzeBurst(TheTrace As PowerTimePair(), ByRef BandWidth As Double, ByRef Peak As Double) As Boolean
        Dim i As Integer
        Dim StartTime As Double
        Dim MaxPower As Double = -999
        Dim StopTime As Double
        ' A first pass finds the highest sample; the -999 start matters only for a trace whose
        ' samples are all lower. The trace needs at least one sample, because the edge searches
        ' index it directly. Both searches always stop, because the maximum sample itself clears
        ' the threshold.
        For i = 0 To UBound(TheTrace, 1)
            MaxPower = Math.Max(TheTrace(i).PowerLevel, MaxPower)
        Next
        i = 0
        ' The edges are the samples just outside the first and last crossing of 3 below the
        ' maximum, or the trace's own ends where the burst reaches them. With a maximum of 0 the
        ' threshold is -3. The width is a time difference and the result is always True.
        Do Until TheTrace(i).PowerLevel > MaxPower - 3
            i += 1
        Loop
        StartTime = TheTrace(Math.Max(i - 1, 0)).TimeStamp
        i = UBound(TheTrace, 1)
        Do Until TheTrace(i).PowerLevel > MaxPower - 3
            i -= 1
        Loop
        StopTime = TheTrace(Math.Min(i + 1, UBound(TheTrace, 1))).TimeStamp
        BandWidth = StopTime - StartTime
        Peak = MaxPower
        Return True
    End Function

    ''' <summary>
    ''' The register starts as nine 1s. Each step outputs the rightmost bit, XORs it with the fifth
    ''' bit, shifts right through RSR and puts the XOR result in the leftmost place that RSR filled
    ''' with 0. Traced from the start, the first nine outputs are 1 and the tenth is 0, so PRBS9(10)
    ''' returns '1111111110'. A Length of 0 or less returns an empty string.
    ''' </summary>
    Public Shared Function PRBS9(Length As Integer) As String
        Dim i As Integer
        Dim FeedbackBit As String, OutputBit As String
        Dim Result As String = ""
        Dim ShiftRegister As String = "111111111"
        For i = 1 To Length
            OutputBit = Right(ShiftRegister, 1)
            FeedbackBit = Mid(ShiftRegister, 5, 1)
            ShiftRegister = RSR(ShiftRegister)
            FeedbackBit = ((Val(FeedbackBit) + Val(OutputBit)) Mod 2).ToString()
            ShiftRegister = FeedbackBit & Right(ShiftRegister, Len(ShiftRegister) - 1)
            Result &= OutputBit
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Right shift of a binary string
    ''' </summary>
    Public Shared Function RSR(ByRef AbinaryString As String) As String
        ' The length is kept: '1011' becomes '0101'. The input needs at least one character, since
        ' Left is given a count one less than the length.
        Return "0" & Left(AbinaryString, Len(AbinaryString) - 1)
    End Function

    ''' <summary>
    ''' Left shift of a binary string
    ''' </summary>
    Public Shared Function LSR(ByRef AbinaryString As String) As String
        ' '1011' becomes '0110'. The same one-character minimum applies as for RSR.
        Return Right(AbinaryString, Len(AbinaryString) - 1) & "0"
    End Function

    ''' <summary>
    ''' The most significant bit comes first and the result is always eight characters: 5 gives
    ''' '00000101'.
    ''' </summary>
    Private Shared Function BytetoBinaryString(AByte As Byte) As String
        Dim i As Integer
        Dim Result As String = ""
        For i = 7 To 0 Step -1
            If (AByte And CInt(2 ^ i)) <> 0 Then
                Result &= "1"
            Else
                Result &= "0"
            End If
        Next
        Return Result
    End Function

    Private Shared Function BinaryStringtoByte(AString As String) As Byte
        ' Strings longer than eight characters return 0 rather than overflowing a Byte. The last
        ' character is the least significant bit, and any character other than '1' counts as 0, so
        ' '101' and '1x1' both give 5.
        If Len(AString) > 8 Then
            Return 0
        End If
        Dim Result As Byte
        For i As Integer = Len(AString) To 1 Step -1
            If Mid(AString, i, 1) = "1" Then
                Result = CByte(Result + 2 ^ (Len(AString) - i))
            End If
        Next
        Return Result
    End Function

    Public Shared Function CalculateSyncWord(BinaryLap As String, ByRef SyncWord As String, ByRef ErrorString As String) As Boolean
        Dim Remainder() As Byte
        Dim RemainderValue As Double
        Dim Generator() As Byte
        Dim GeneratorString As String
        Dim GeneratorValue As Double
        Dim GeneratorHex As String
        Dim i As Integer
        Dim Lap(23) As Byte
        Dim PNSequence() As Byte
        Dim PNString As String
        Dim PNHex As String = "0x3F2A33DD69B121C1"
        GeneratorHex = "0x585713DA9"
        Dim Information(29) As Byte
        Dim ScrambledInformation(29) As Byte
        Dim CodeWord(63) As Byte
        ReDim Remainder(33)
        Dim Result(63) As Byte
        Dim InformationValue As Double

        PNString = HexStringToBinaryString(PNHex)
        ReDim PNSequence(Len(PNString) - 1)
        For i = 0 To UBound(PNSequence, 1)
            PNSequence(i) = CByte(Mid(PNString, i + 1, 1))
        Next

        GeneratorString = HexStringToBinaryString(GeneratorHex)
        ReDim Generator(Len(GeneratorString) - 1)
        For i = 0 To UBound(Generator, 1)
            Generator(i) = CByte(Mid(GeneratorString, i + 1, 1))
        Next

        ' The LAP must be exactly 24 characters of '0' and '1', first character first in the
        ' information bits. On rejection, ErrorString is set and SyncWord is left untouched; on
        ' success, ErrorString is not written.
        If Len(BinaryLap) <> 24 Then
            ErrorString = "Error: Invalid LAP"
            Return False
        End If

        For i = 1 To 24
            If Mid(BinaryLap, i, 1) = "1" Or Mid(BinaryLap, i, 1) = "0" Then
                Lap(i - 1) = CByte(Mid(BinaryLap, i, 1))
            Else
                ErrorString = "Error: Invalid character in LAP"
                Return False
            End If
        Next

        ' Information is 30 bits: the 24 LAP bits followed by six bits chosen by the last LAP bit,
        ' 001101 when it is 0 and 110010 when it is 1.
        For i = 0 To 23
            Information(i) = Lap(i)
        Next

        ' Append the barker sequence
        If Lap(23) = 0 Then
            Information(24) = 0
            Information(25) = 0
            Information(26) = 1
            Information(27) = 1
            Information(28) = 0
            Information(29) = 1
        Else
            Information(24) = 1
            Information(25) = 1
            Information(26) = 0
            Information(27) = 0
            Information(28) = 1
            Information(29) = 0
        End If

        ' PN bits 34 to 63 are XORed onto the 30 information bits, lining them up with the
        ' positions they take at the top of the 64-bit code word.
        For i = 0 To 29
            ScrambledInformation(i) = (Information(i) + PNSequence(34 + i)) Mod 2
        Next

        ' The remainder comes from ordinary numeric Mod on the two bit arrays, each read as a
        ' binary number with index 0 as the most significant bit. Both values fit well inside a
        ' Double's exact integer range, so the Mod is exact, and the remainder is written back as
        ' 34 bits.
        GeneratorValue = BinaryByteArraytoDouble(Generator)
        InformationValue = BinaryByteArraytoDouble(ScrambledInformation)
        RemainderValue = InformationValue Mod GeneratorValue
        Remainder = DoubleToBinaryByteArray(RemainderValue, 34)

        ' Code word layout: bits 0 to 33 are the remainder and bits 34 to 63 are the scrambled
        ' information. The whole word is then XORed with PN bits 0 to 63, which gives the
        ' 64-character result, so the PN constant must convert to at least 64 bits.
        For i = 0 To 33
            CodeWord(i) = Remainder(i)
        Next
        For i = 34 To 63
            CodeWord(i) = ScrambledInformation(i - 34)
        Next

        For i = 0 To 63
            Result(i) = (CodeWord(i) + PNSequence(i)) Mod 2
        Next

        SyncWord = BinaryByteArrayToBinaryString(Result)
        Return True
    End Function

    Private Shared Function DoubleToBinaryByteArray(ADouble As Double, NumDigits As Integer) As Byte()
        Dim Result() As Byte
        Dim BinaryString As String = ""
        ' Expects a non-negative whole number. Digits are built least significant first and
        ' then left-padded with 0 to NumDigits digits, so 5 in 34 digits is 31 zeros followed by 101.
        Do While ADouble <> 0
            BinaryString = CStr(ADouble Mod 2) & BinaryString
            ADouble = CLng(ADouble) \ 2
        Loop
        ' NumDigits must be at least the number of digits built above, because this padding loop
        ' stops only at an exact length.
        Do While Len(BinaryString) <> NumDigits
            BinaryString = "0" & BinaryString
        Loop
        ReDim Result(Len(BinaryString) - 1)
        For i As Integer = 0 To UBound(Result, 1)
            If Mid(BinaryString, i + 1, 1) = "1" Then
                Result(i) = 1
            Else
                Result(i) = 0
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Each byte from ute.HexStringToByteArray becomes eight characters, most significant first. So
    ''' a byte of value 5 gives '00000101', and the result is always eight times the byte count
    ''' long.
    ''' </summary>
    Public Shared Function HexStringToBinaryString(AString As String) As String
        Dim Bytes() As Byte = ute.HexStringToByteArray(AString)
        Dim i, j As Integer
        Dim Result As String = ""
        For i = 0 To UBound(Bytes, 1)
            For j = 0 To 7
                If (Bytes(i) And 2 ^ (7 - j)) = 2 ^ (7 - j) Then
                    Result &= "1"
                Else
                    Result &= "0"
                End If
            Next
        Next
        Return Result
    End Function

    Public Shared Function BinaryStringtoHexString(sBin As String) As String
        Dim i, PadCount, BinLength As Integer
        Dim Nibble As String
        Dim Result As String = ""
        BinLength = sBin.Length
        Nibble = ""
        ' The string is padded on the left to a multiple of four so the leftmost nibble is
        ' complete: '101101' becomes '00101101' and gives '2D'. A length already divisible by four
        ' gives a PadCount of 4, which means no padding, and an empty string returns empty. Digits
        ' are upper case, and a nibble holding any character other than 0 or 1 adds nothing.
        PadCount = 4 - BinLength Mod 4
        i = 0
        If PadCount <> 4 Then
            For i = 1 To PadCount
                sBin = "0" & sBin
            Next
        End If
        Do While sBin <> ""
            Nibble = sBin.Substring(0, 4)
            sBin = sBin.Substring(4)
            Select Case Nibble
                Case "0000"
                    Result &= "0"
                Case "0001"
                    Result &= "1"
                Case "0010"
                    Result &= "2"
                Case "0011"
                    Result &= "3"
                Case "0100"
                    Result &= "4"
                Case "0101"
                    Result &= "5"
                Case "0110"
                    Result &= "6"
                Case "0111"
                    Result &= "7"
                Case "1000"
                    Result &= "8"
                Case "1001"
                    Result &= "9"
                Case "1010"
                    Result &= "A"
                Case "1011"
                    Result &= "B"
                Case "1100"
                    Result &= "C"
                Case "1101"
                    Result &= "D"
                Case "1110"
                    Result &= "E"
                Case "1111"
                    Result &= "F"
            End Select
        Loop
        Return Result
    End Function

    Private Shared Function BinaryByteArraytoDouble(BytArray() As Byte) As Double
        Dim Result As Double
        Dim i As Integer
        ' Index 0 is the most significant bit, and only elements equal to 1 count: {1,0,1} gives
        ' 5.
        Dim UpperBound As Integer = UBound(BytArray, 1)
        Result = 0
        For i = 0 To UpperBound
            If BytArray(i) = 1 Then
                Result += 2 ^ (UpperBound - i)
            End If
        Next
        Return Result
    End Function

    Private Shared Function BinaryStringtoDouble(AString As String) As Double
        Dim Result As Double
        Dim i As Integer
        Dim StringLength As Integer = Len(AString)
        Result = 0
        ' The same weighting applies to strings: the first character is the most significant, and
        ' only '1' adds its power of two, so '110' gives 6.
        For i = 1 To StringLength
            If Mid(AString, i, 1) = "1" Then
                Result += 2 ^ (StringLength - i)
            End If
        Next
        Return Result
    End Function

    Private Shared Function BinaryByteArrayToBinaryString(BytArray() As Byte) As String
        Dim i As Integer
        Dim Result As String = ""
        ' Every element not equal to 1 is written as '0', so the output is always a pure 0/1
        ' string as long as the array.
        For i = 0 To UBound(BytArray, 1)
            If BytArray(i) = 1 Then
                Result &= "1"
            Else
                Result &= "0"
            End If
        Next
        Return Result
    End Function

    Public Shared Sub PressKeyToContinue()
        ' The call waits in a system-modal box until the operator dismisses it; the button pressed
        ' is not read.
        MsgBox(USR_MSG_CLICK_OK, MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, USR_MSGBOX_TITLE)
    End Sub

    Public Shared Function DblToString(ADouble As Double, DecimalPlaces As Integer) As String
        ' The value is rounded first, then given fixed decimals, and a non-negative value gets a
        ' leading space so it lines up with a minus sign. Example: 2 with two places gives '
        ' 2.00'. With 1.5 and two places, ' 1.5' has its point at position 3 and one digit after
        ' it, so one '0' is added for ' 1.50'. -1.5 with three places gives '-1.500'.
        ADouble = ute.RoundTo(ADouble, DecimalPlaces)
        Dim i, j As Integer
        Dim Result As String = ADouble.ToString()
        If ADouble >= 0 Then
            Result = " " & Result
        End If
        If Int(ADouble) = ADouble Then
            If DecimalPlaces <> 0 Then
                Result &= "."
                For i = 1 To DecimalPlaces
                    Result &= "0"
                Next
            End If
        Else
            i = 1
            Do Until Mid(Result, i, 1) = "."
                i += 1
            Loop
            If Len(Result) - i <> DecimalPlaces Then
                For j = Len(Result) - i To DecimalPlaces - 1
                    Result &= "0"
                Next
            End If
        End If
        Return Result
    End Function

    Public Shared Function FindPowerDownTime(ByRef TheSA As ISignalAnalyzer, ByRef PowerDownTime As Double, ByRef ErrorString As String) As Boolean
        ErrorString = ERR_MSG_NO_ERROR
        Dim i, StartIndex As Integer
        Dim Trace() As PowerTimePair = Nothing
        TheSA.Sweep(1)
        If Not TheSA.ReadTimeTrace(Trace) Then
            ErrorString = ERR_MSG_BURST_NOT_FOUND
            Return False
        End If
        ' The search starts a third of the way into the trace, for example at index 200 when the
        ' last index is 600. It moves forward to the first sample more than 30 below the power at
        ' that start sample and returns that sample's time stamp. Reaching the end of the trace
        ' without such a drop is reported as a missing power-down ramp.
        StartIndex = CInt(Int(UBound(Trace, 1) / 3))
        i = StartIndex
        Do Until Trace(i).PowerLevel < Trace(StartIndex).PowerLevel - 30
            i += 1
            If i > UBound(Trace, 1) Then
                ErrorString = ERR_MSG_NO_POWER_DOWN_RAMP
                Return False
            End If
        Loop
        PowerDownTime = Trace(i).TimeStamp
        Return True
    End Function

    Public Shared Function GetIQ(ByRef theSA As ISignalAnalyzer, ByRef TheIQData As IQData(), ByRef ErrorString As String) As Boolean
    End Function

    Public Shared Function LoadOutDetails(ByRef ErrorMessage As String, OutCode As String, ByRef OutParameters As edr_out_parameters) As Boolean
        ' The paths are plain concatenations: the folder is gsOutputPath followed directly by the
        ' code, and the file inside it is the code plus '.xml'. A missing folder is created first,
        ' so a new code leaves the folder in place and returns the file-not-found message.
        Dim OutFolder As String = ute.gsOutputPath & OutCode
        Dim OutFile As String
        If Not Directory.Exists(OutFolder) Then
            Try
                Directory.CreateDirectory(OutFolder)
            Catch ex As Exception
                ErrorMessage = ERR_MSG_OUT_FOLDER
                Return False
            End Try
        End If
        OutFile = OutFolder & "\" & OutCode & ".xml"
        If File.Exists(OutFile) Then
            Try
                OutParameters = CType(ute.LoadConfigurationFromXml(OutFile, GetType(edr_out_parameters)), edr_out_parameters)
            Catch ex As Exception
                ErrorMessage = ERR_MSG_XML_READ
                Return False
            End Try
        Else
            ErrorMessage = ERR_MSG_XML_NOT_FOUND
            Return False
        End If
        ' A load that yields Nothing gets the same read-error text as one that throws.
        ' OutParameters is assigned only when the file exists and loads.
        If OutParameters Is Nothing Then
            ErrorMessage = ERR_MSG_XML_READ
            Return False
        End If
        ErrorMessage = ERR_MSG_NO_ERROR
        Return True
    End Function

    ''' <summary>
    ''' Each BR and EDR packet type has a payload size in bits, and the result is the total divided
    ''' by that size, rounded up. Example: 1,600,000 bits of DH1 at 216 bits per packet is 7407.4,
    ''' so 7408. Any other packet type leaves the size at 0; the division then gives infinity or
    ''' NaN, CInt throws, and the Catch returns 0.
    ''' </summary>
    Public Shared Function fnGetTotalPacketsByPacketType(ReturnPayLoadinBits As Integer, m_packetType As PacketType) As Integer
        Dim iPayloadBits As Integer = 0
        Try
            Select Case m_packetType
                Case PacketType.DH1
                    iPayloadBits = 216
                Case PacketType.DH3
                    iPayloadBits = 1472
                Case PacketType.DH5
                    iPayloadBits = 2720
                Case PacketType.TWO_DH1
                    iPayloadBits = 432
                Case PacketType.TWO_DH3
                    iPayloadBits = 2936
                Case PacketType.TWO_DH5
                    iPayloadBits = 5432
                Case PacketType.THREE_DH1
                    iPayloadBits = 664
                Case PacketType.THREE_DH3
                    iPayloadBits = 4416
                Case PacketType.THREE_DH5
                    iPayloadBits = 8168
                Case Else
                    iPayloadBits = 0
            End Select
            Return CInt(Math.Ceiling(ReturnPayLoadinBits / iPayloadBits))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Shared Function fnConvertBERResultFromStringToDouble(sBERpercent As String) As Double
        ' 'Simulation' produces a random value: a whole number from 100 to 999, divided by 1000 or
        ' by 1,000,000, then by 100, so the result lies between 0.000001 and 0.00999. Otherwise
        ' line breaks are removed, and the text before the first comma is parsed as a percentage
        ' and divided by 100, so '0.05,...' gives 0.0005. Input with no comma makes Left fail,
        ' which surfaces as a CBTException.
        If sBERpercent = "Simulation" Then
            Randomize()
            Dim sBER As String = CStr(CInt(Int(900 * Rnd() + 100)) / 10 ^ (3 * CInt(Int(2 * Rnd() + 1))))
            sBER = Replace(sBER, vbCr, "")
            sBER = Replace(sBER, vbLf, "")
            Return CDbl(sBER) / 100
        End If
        Try
            sBERpercent = Replace(sBERpercent, vbCr, "")
            sBERpercent = Replace(sBERpercent, vbLf, "")
            sBERpercent = Left(sBERpercent, InStr(sBERpercent, ",") - 1)
            Return CDbl(sBERpercent) / 100
        Catch ex As Exception
            Throw New CBTException("FAILED TO READ BER MEASUREMENT RESULT")
        End Try
    End Function

    Public Shared Function fnConvertPERResultFromStringToDouble(sPERpercent As String) As Double
        ' Unlike the BER conversion, this value is not divided by 100, so it stays a percentage.
        ' In simulation it is a random value from 23.5 to 32. Otherwise the text before the first
        ' comma is parsed, and input with no comma raises a CBTException.
        If sPERpercent = "Simulation" Then
            Dim sPER As String
            If InStr(sPERpercent, ",") > 0 Then
                sPER = Left(sPERpercent, InStr(sPERpercent, ",") - 1)
            Else
                Randomize()
                sPER = CStr(CInt(850 * Rnd() + 2350) / 100)
            End If
            sPER = Replace(sPER, vbCr, "")
            sPER = Replace(sPER, vbLf, "")
            Return CDbl(sPER)
        End If
        Try
            sPERpercent = Replace(sPERpercent, vbCr, "")
            sPERpercent = Replace(sPERpercent, vbLf, "")
            sPERpercent = Left(sPERpercent, InStr(sPERpercent, ",") - 1)
            Return CDbl(sPERpercent)
        Catch ex As Exception
            Throw New CBTException("FAILED TO READ BER MEASUREMENT RESULT")
        End Try
    End Function

End Class
