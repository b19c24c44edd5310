<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class cChartForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart()
        Me.SuspendLayout()
        '
        'C1Chart1
        '
        Me.C1Chart1.BackColor = System.Drawing.Color.White
        Me.C1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.Size = New System.Drawing.Size(600, 200)
        Me.C1Chart1.TabIndex = 0
        '
        'cChartForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(600, 200)
        Me.Controls.Add(Me.C1Chart1)
        Me.Name = "cChartForm"
        Me.ShowIcon = False
        Me.Text = "Chart"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
End Class
