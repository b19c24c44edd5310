''' <summary>
''' The digit conversions and the trace and phase analysis that the measurements rest on
''' (bt_edr_base, edr_packet_analysis).
''' </summary>
Public Class AnalysisTests
    <Fact>
    Public Sub AnOddCountOfHexDigitsLosesNoDigitThroughBinary()
        Dim binary As String = bt_edr_base.HexStringToBinaryString("0x585713DA9")   ' CalculateSyncWord's generator
        Assert.Equal("585713DA9", bt_edr_base.BinaryStringtoHexString(binary).TrimStart("0"c))
    End Sub

    <Fact>
    Public Sub ABurstFillingTheCaptureIsMeasuredFromEndToEnd()
        Dim trace = {0.0, 0.0, -1.0}.Select(Function(p, i) New PowerTimePair With {.TimeStamp = i * 0.5, .PowerLevel = p}).ToArray()
        Dim bandwidth, peak As Double
        Assert.True(bt_edr_base.AnalyzeBurst(trace, bandwidth, peak))
        Assert.Equal({1.0, 0.0}, {bandwidth, peak})
    End Sub

    ''' <summary>
    ''' One sample a symbol. The phase takes the 8DPSK steps of "001110" (π/4, then a half turn)
    ''' from symbols 10, 50 and 90; every other step is a quarter turn back.
    ''' </summary>
    <Fact>
    Public Sub EachPhaseSequenceOfABitStringIsFoundWhereItStarts()
        Dim phase(399) As Single
        For n As Integer = 1 To 399
            Dim stepAngle As Double = -Math.PI / 2
            If n < 100 AndAlso n Mod 40 = 11 Then stepAngle = Math.PI / 4
            If n < 100 AndAlso n Mod 40 = 12 Then stepAngle = Math.PI
            phase(n) = CSng(phase(n - 1) + stepAngle)
        Next
        Assert.Equal({10, 50, 90}, edr_packet_analysis.find_bin_sequence_in_PSK(phase, "001110", bt_edr_base.PacketType.THREE_DH1, 1, 1))
    End Sub

    ''' <summary>
    ''' π/4-DQPSK steps of each kind: compensation takes each symbol's ideal step away, leaving 0.
    ''' </summary>
    <Fact>
    Public Sub Pi4DqpskCompensationLeavesNoPhaseErrorOnIdealSteps()
        Dim steps = {Math.PI / 4, -Math.PI * 3 / 4, Math.PI * 3 / 4, -Math.PI / 4}
        Dim phase(8) As Single
        For n As Integer = 1 To 8
            phase(n) = CSng(phase(n - 1) + steps((n - 1) Mod 4))
        Next
        Dim compensated = edr_packet_analysis.compensate_with_complex_conjugate(phase, 1, 1, "pi/4-DQPSK")
        Assert.All(compensated.Skip(1), Sub(p) Assert.InRange(p, -0.00001, 0.00001))
    End Sub
End Class
