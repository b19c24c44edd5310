''' <summary>
''' The digit conversions that the packet analysis rests on (bt_edr_base).
''' </summary>
Public Class AnalysisTests
    <Fact>
    Public Sub AnOddCountOfHexDigitsLosesNoDigitThroughBinary()
        Dim binary As String = bt_edr_base.HexStringToBinaryString("0x585713DA9")   ' CalculateSyncWord's generator
        Assert.Equal("585713DA9", bt_edr_base.BinaryStringtoHexString(binary).TrimStart("0"c))
    End Sub
End Class
