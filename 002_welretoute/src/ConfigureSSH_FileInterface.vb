''' <summary>
''' Dialog that edits the saved SSH connection (address, user, password), tests it with a connect,
''' and saves it when Save &amp; Exit is pressed.
''' </summary>
Public Class ConfigureSSH_FileInterface

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "SSH - Launch Configuration"
        loadInterface()

    End Sub

    ''' <summary>
    ''' Fills the fields from the saved configuration (defaults when no file exists).
    ''' </summary>
    Private Sub loadInterface()
        Dim configuration As SSH_Config = SSH_Shell.SSH_LoadConfiguration()

        TextBox_IPAddress.Text = configuration.IPAddress
        TextBox_Username.Text = configuration.Username
        TextBox_Password.Text = configuration.Password
        CheckBox_HidePassword.Checked = configuration.hidePassword
        CheckBox_HidePassword_CheckedChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub CheckBox_HidePassword_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_HidePassword.CheckedChanged
        If CheckBox_HidePassword.Checked Then
            TextBox_Password.PasswordChar = "*"c
        Else
            TextBox_Password.PasswordChar = ControlChars.NullChar
        End If
    End Sub

    ''' <summary>
    ''' Connects with the values as typed (not saved). A successful connection stays open, and
    ''' SSH_Shell.Initialize reuses it while the settings are the same.
    ''' </summary>
    Private Sub Button_Connect_Click(sender As System.Object, e As System.EventArgs) Handles Button_Connect.Click
        Dim configuration As New SSH_Config(SSH_Shell.SSH_CheckValues(TextBox_IPAddress.Text), TextBox_Username.Text, TextBox_Password.Text, CheckBox_HidePassword.Checked)

        Try
            If SSH_Shell.SSHCommand_Connect(configuration) Then
                MessageBox.Show(Me, "Successfully connected to " & configuration.IPAddress & " as " & configuration.Username & ".", "LorroTro Automation Explorer")
            Else
                MessageBox.Show(Me, "Failed to connect to " & configuration.IPAddress & " as " & configuration.Username & ".", "LorroTro Automation Explorer")
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "Failed to connect to " & configuration.IPAddress & " as " & configuration.Username & "." & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "LorroTro Automation Explorer")
        End Try
    End Sub

    Private Sub Button_Save_Click(sender As System.Object, e As System.EventArgs) Handles Button_Save.Click
        SSH_Shell.SSH_SaveConfiguration(TextBox_IPAddress.Text, TextBox_Username.Text, TextBox_Password.Text, CheckBox_HidePassword.Checked)

        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing, so the file on disk is unchanged.
    ''' </summary>
    Private Sub Button_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Button_Cancel.Click
        Me.Close()
    End Sub

End Class
