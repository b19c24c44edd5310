''' <summary>
''' Window of the chart a test case draws into; the type of the globals gfChart and gfChartCopy.
''' limit and limit1 are the levels that AddGraphValue adds beside each value as limit lines
''' (-1 = no such line).
''' </summary>
Public Class cChartForm

    Public limit As Double = -1
    Public limit1 As Double = -1

    ''' <summary>
    ''' Puts the chart, as drawn now, on the clipboard as a bitmap.
    ''' </summary>
    Public Sub CopyChartToClipBoard()
        Dim chartImage As New Bitmap(C1Chart1.Width, C1Chart1.Height)
        C1Chart1.DrawToBitmap(chartImage, New Rectangle(0, 0, chartImage.Width, chartImage.Height))
        Clipboard.SetImage(chartImage)
    End Sub

End Class
