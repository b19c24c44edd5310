''' <summary>
''' ShowDialog returns Ignore for Continue and Cancel for Abort or any other close.
''' </summary>
Public Class cRFPath_Compensation_PopupDialog_Error

    Private Sub Button_Abort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Abort.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button_Continue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Continue.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Me.Close()
    End Sub

    Public Sub New(ByVal limit As String, ByVal value As String, ByVal deviation As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel 'closing the form with "X" or ALT+F4 counts as Abort

        ' The resource text of Label1 must contain these placeholders; if one is missing, that
        ' value is never shown.
        Label1.Text = Label1.Text.Replace("<LIMIT>", limit).Replace("<VALUE>", value).Replace("<DEV>", deviation)

    End Sub
End Class
