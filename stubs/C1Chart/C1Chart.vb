' Stands in for ComponentOne C1Chart for WinForms (C1.Win.C1Chart.C1Chart): a Control that keeps the
' series handed to it and draws them as lines, scaled to the range of their data.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class C1Chart
    Inherits Control

    Public ReadOnly Property Header As New Title
    Public ReadOnly Property ChartArea As New Area
    Public ReadOnly Property ChartGroups As New ChartGroups
    Public ReadOnly Property Legend As New Legend

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
    End Sub

    ''' <summary>Removes all series and hides the legend; texts, size and colours stay.</summary>
    Public Sub Reset()
        ChartGroups.Group0.ChartData.SeriesList.Clear()
        Legend.Visible = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim seriesList As ChartDataSeriesCollection = ChartGroups.Group0.ChartData.SeriesList
        Dim lineHeight As Integer = Font.Height
        ' Plot area: header above, Y axis text and Y range on the left, X range and X axis text below,
        ' legend (if shown) on the right.
        Dim plot As New Rectangle(60, lineHeight + 6, Width - 70, Height - 3 * lineHeight - 12)
        Dim legendWidth As Integer = 0
        If Legend.Visible Then
            For Each series As ChartDataSeries In seriesList
                If series.LegendEntry Then legendWidth = Math.Max(legendWidth, CInt(g.MeasureString(series.Label, Font).Width) + 44)
            Next
            plot.Width -= legendWidth
        End If
        If plot.Width < 1 Or plot.Height < 1 Then Return

        Dim centre As New StringFormat With {.Alignment = StringAlignment.Center}
        g.DrawString(Header.Text, Font, Brushes.Black, Width / 2.0F, 2, centre)
        g.DrawString(ChartArea.AxisX.Text, Font, Brushes.Black, plot.Left + plot.Width / 2.0F, plot.Bottom + lineHeight + 4, centre)
        Dim state As GraphicsState = g.Save()
        g.TranslateTransform(2, plot.Top + plot.Height / 2.0F)
        g.RotateTransform(-90)
        g.DrawString(ChartArea.AxisY.Text, Font, Brushes.Black, 0, 0, centre)
        g.Restore(state)
        g.DrawRectangle(Pens.Black, plot)

        ' Range of all points of all series.
        Dim xMin As Double = Double.MaxValue, xMax As Double = Double.MinValue
        Dim yMin As Double = Double.MaxValue, yMax As Double = Double.MinValue
        For Each series As ChartDataSeries In seriesList
            For i As Integer = 0 To Math.Min(series.X.Length, series.Y.Length) - 1
                xMin = Math.Min(xMin, series.X(i)) : xMax = Math.Max(xMax, series.X(i))
                yMin = Math.Min(yMin, series.Y(i)) : yMax = Math.Max(yMax, series.Y(i))
            Next
        Next
        If xMin <= xMax Then
            If xMax = xMin Then xMin -= 1 : xMax += 1
            If yMax = yMin Then yMin -= 1 : yMax += 1
            ' A margin of 5 % keeps lines at the lowest and highest value off the frame.
            Dim margin As Double = (yMax - yMin) * 0.05
            yMin -= margin : yMax += margin
            g.DrawString(yMax.ToString("G4"), Font, Brushes.Black, 18, plot.Top)
            g.DrawString(yMin.ToString("G4"), Font, Brushes.Black, 18, plot.Bottom - lineHeight)
            g.DrawString(xMin.ToString("G6"), Font, Brushes.Black, plot.Left, plot.Bottom + 2)
            g.DrawString(xMax.ToString("G6"), Font, Brushes.Black, plot.Right, plot.Bottom + 2, New StringFormat With {.Alignment = StringAlignment.Far})

            For Each series As ChartDataSeries In seriesList
                Dim count As Integer = Math.Min(series.X.Length, series.Y.Length)
                If count < 2 Then Continue For
                Dim points(count - 1) As PointF
                For i As Integer = 0 To count - 1
                    points(i) = New PointF(CSng(plot.Left + (series.X(i) - xMin) / (xMax - xMin) * plot.Width),
                                           CSng(plot.Bottom - (series.Y(i) - yMin) / (yMax - yMin) * plot.Height))
                Next
                Using pen As Pen = SeriesPen(series)
                    g.DrawLines(pen, points)
                End Using
            Next
        End If

        ' Legend: on the right (East), one line per series that has LegendEntry set.
        If Legend.Visible Then
            Dim y As Integer = plot.Top
            For Each series As ChartDataSeries In seriesList
                If Not series.LegendEntry Then Continue For
                Using pen As Pen = SeriesPen(series)
                    g.DrawLine(pen, plot.Right + 10, y + lineHeight \ 2, plot.Right + 30, y + lineHeight \ 2)
                End Using
                g.DrawString(series.Label, Font, Brushes.Black, plot.Right + 34, y)
                y += lineHeight + 2
            Next
        End If
    End Sub

    Private Shared Function SeriesPen(ByVal series As ChartDataSeries) As Pen
        Dim pen As New Pen(series.LineStyle.Color, series.LineStyle.Thickness)
        If series.LineStyle.Pattern = LinePatternEnum.Dot Then pen.DashStyle = DashStyle.Dot
        Return pen
    End Function
End Class
