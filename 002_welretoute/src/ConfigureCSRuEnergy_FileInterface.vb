' A Windows Forms dialog that edits and tries out the launch settings for a device reached through
' CSR_USB_Shell. On construction it reads the stored connection with UE_LoadConnection and fills
' the key, firmware, cache and transport controls, showing placeholder text for unset paths. Query
' rebuilds the transport list from attached devices. Upload and Test open a handle on the
' transport named in the combo text, then load firmware or run a radio sequence, and close the
' handle. Button4 turns placeholders back into empty strings before passing all four values to
' UE_SaveConnectionString and closing the form.
Imports System, System.Collections, System.ComponentModel, System.Data, System.Text, System.Drawing, System.IO, System.Text.RegularExpressions, System.Runtime.InteropServices

Public Class ConfigureCSRuEnergy_FileInterface

    Private sConfigFile As String = ""
    Private maxLen As UInt16 = 255
    ''' <summary>
    ''' Starting folder for the firmware picker; each successful pick moves it to the chosen file's
    ''' parent folder, so the next browse opens there while this form is alive.
    ''' </summary>
    Private defaultDirectoryFW As String = Path.Combine(_welreto.ute.gsStartPath, "CSR uEnergy Default Files")
    Private defaultDirectoryCSKey As String = Path.Combine(_welreto.ute.gsStartPath, "CSR uEnergy Default Files")
    ''' <summary>
    ''' Placeholder texts; the Upload, Test and save handlers compare the text boxes against these
    ''' exact strings to tell an unset path from a real one, so editing them changes all those
    ''' checks.
    ''' </summary>
    Private defaultCsKeyValue As String = "Select a .xml cs key file"
    Private defaultxbvFirmwareValue As String = "Select .xbv firmware file"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "CSR uEnergy - Launch Configuration"
        ' Runs after InitializeComponent because it writes into the designer-created controls.
        loadInterface()
    End Sub

    Private Sub loadInterface()
        Dim thisConfig As CSR_uEnergy_Config
        thisConfig = CSR_USB_Shell.UE_LoadConnection()

        ' Key
        If Not String.IsNullOrEmpty(thisConfig.CsKeyFile) Then
            Me.TextBox_uEnergy_CSKey.Text = thisConfig.CsKeyFile
        Else
            Me.TextBox_uEnergy_CSKey.Text = defaultCsKeyValue
        End If

        ' Firmware
        If Not String.IsNullOrEmpty(thisConfig.xbvFirmwareFile) Then
            Me.TextBox_uEnergy_FirmwareFile.Text = thisConfig.xbvFirmwareFile
        Else
            Me.TextBox_uEnergy_FirmwareFile.Text = defaultxbvFirmwareValue
        End If

        ' CsCache
        If thisConfig.csCache = 1 Then
            ' The cache level is shown as text either way; Upload and Test later read it with
            ' Byte.Parse and save with Int32.Parse, so it must stay numeric text, e.g. a stored 1
            ' shows "1".
            Me.ComboBox_csCache.Text = thisConfig.csCache.ToString()
        Else
            Me.ComboBox_csCache.Text = thisConfig.csCache.ToString()
        End If

        ' Transport
        Me.ComboBox_uEnergy_Transport.Items.Clear()
        ' The list is rebuilt with only the stored connection string; with none stored the combo
        ' stays empty and Upload and Test refuse to run until Query fills it.
        If Not String.IsNullOrEmpty(thisConfig.ConnectionString) Then
            Me.ComboBox_uEnergy_Transport.Items.Add(thisConfig.ConnectionString)
            Me.ComboBox_uEnergy_Transport.Text = thisConfig.ConnectionString
        End If
    End Sub

    Private Sub TextBox_FirmwareFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_uEnergy_FirmwareFile.Click

        ' Opened by clicking the text box itself; cancelling the dialog leaves the current text
        ' unchanged.
        Dim fdFirmwareFile As OpenFileDialog = New OpenFileDialog()

        fdFirmwareFile.Filter = "uEnergy Firmware File (*.xbv)|*.xbv"
        fdFirmwareFile.InitialDirectory = defaultDirectoryFW
        fdFirmwareFile.RestoreDirectory = True
        fdFirmwareFile.Multiselect = False
        If fdFirmwareFile.ShowDialog() = DialogResult.OK Then
            TextBox_uEnergy_FirmwareFile.Text = fdFirmwareFile.FileName
            defaultDirectoryFW = System.IO.Directory.GetParent(fdFirmwareFile.FileName).FullName
        End If
    End Sub

    Private Sub Button_uEnergy_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_uEnergy_Query.Click
        Dim tmpPorts() As String = {}
        Dim tmpTransports() As String = {}

        ' The arrays start empty, and the transport names are read back from tmpTransports after
        ' the call.
        CSR_USB_Shell.UE_QueryDevice(tmpPorts, tmpTransports)

        Me.ComboBox_uEnergy_Transport.Items.Clear()
        ' Clearing the text as well as the items means a query that finds nothing leaves no
        ' earlier transport selected.
        Me.ComboBox_uEnergy_Transport.Text = ""
        If tmpTransports.Length > 0 Then
            If Not String.IsNullOrEmpty(tmpTransports(0)) Then
                ' The combo Text is what gets passed to uetOpen and saved, so the first
                ' transport becomes the active interface.
                Me.ComboBox_uEnergy_Transport.Items.AddRange(tmpTransports)
                ' The list is filled only when the first returned name is non-empty, but the count
                ' message reports the array length either way.
                Me.ComboBox_uEnergy_Transport.Text = Me.ComboBox_uEnergy_Transport.Items(0)
            End If
            MessageBox.Show(Me, "Found " & tmpTransports.Length.ToString & " CSR devices.", "LorroTro Automation Explorer")
        Else
            MessageBox.Show(Me, "Found " & tmpTransports.Length.ToString & " CSR devices.", "LorroTro Automation Explorer")
        End If
    End Sub

    Private Sub Button_uenergy_Upload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_uenergy_Upload.Click
        Dim handle As IntPtr = IntPtr.Zero
        Dim cacheLevel As Byte = 0
        Dim statusCode As Int32

        Dim tmpCsKey As String = ""

        ' A transport must be selected before anything is opened; Query or the stored connection
        ' supply it.
        If (Me.ComboBox_uEnergy_Transport.Items.Count = 0) Or (Me.ComboBox_uEnergy_Transport.Text = "") Then
            MessageBox.Show(Me, "Error CSR uEnergy: Please select a CSR interface. Use Query to refresh the list of CSR devices.", "LorroTro Automation Explorer")
            Exit Sub
        End If

        ' check whether is exists
        If (TextBox_uEnergy_FirmwareFile.Text = defaultxbvFirmwareValue) Or (Not IO.File.Exists(TextBox_uEnergy_FirmwareFile.Text)) Then
            MessageBox.Show(Me, "Error CSR uEnergy: Please set the Firmware file to a local accessible file.", "LorroTro Automation Explorer")
            Exit Sub
        End If

        ' use the key file, if set
        If TextBox_uEnergy_CSKey.Text <> defaultCsKeyValue Then
            tmpCsKey = Me.TextBox_uEnergy_CSKey.Text
        End If

        ' The returned status is not inspected; a handle that stays IntPtr.Zero is what marks a
        ' failed open and skips the upload.
        statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetOpen(Me.ComboBox_uEnergy_Transport.Text, tmpCsKey, handle)
        Try
            If handle <> IntPtr.Zero Then
                ' Byte.Parse throws for non-numeric text or values outside 0 to 255; the Finally
                ' block still runs uetClose.
                cacheLevel = Byte.Parse(Me.ComboBox_csCache.Text)
                statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetLoadPtFirmware(handle, Me.TextBox_uEnergy_FirmwareFile.Text, cacheLevel)
                ' The raw status number is shown here, without the UE_ReturnErrorMessage text that
                ' Test adds.
                MessageBox.Show(Me, "Upload firmware file complete. Status: " & statusCode.ToString, "LorroTro Automation Explorer")
            End If
        Finally
            ' Close is called even when the handle is still 0, and when the upload threw.
            statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetClose(handle)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the transport, optionally loads firmware, then runs TX start, stop, RX start, get
    ''' results, stop and close in that order. Each step appends its status to ret as a comma list
    ''' and a labelled line to testError; later steps run whatever earlier statuses were, and only a
    ''' zero handle skips the whole sequence.
    ''' </summary>
    Private Sub Button_uEnergy_Test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_uEnergy_Test.Click

        Dim tmpCsKey As String

        Dim handle As IntPtr = IntPtr.Zero
        Dim statusCode As Int32
        Dim ret As String = ""
        Dim testError As String = ""
        Dim cacheLevel As Byte

        ' define common test parameters
        ' statuscode width
        Dim statusWidth As Int32 = 3
        ' Preset to 1 before the sequence; when the handle is zero it is reset to 0 for the
        ' report.
        Dim returnedPackets As UInt16

        ' Tx
        Dim channel As Byte
        Dim txLength As Byte
        Dim txPayload As Byte
        ' Rx
        Dim rssiAverage As Int16
        Dim reserved As UInt16

        If (Me.ComboBox_uEnergy_Transport.Items.Count = 0) Or (Me.ComboBox_uEnergy_Transport.Text = "") Then
            MessageBox.Show(Me, "Error CSR uEnergy: Please select a CSR interface. Use Query to refresh the list of CSR devices.", "LorroTro Automation Explorer")
            Exit Sub
        End If

        ' if key isn't set or not found, skip load step
        If (TextBox_uEnergy_CSKey.Text.Equals(defaultCsKeyValue) Or String.IsNullOrEmpty(TextBox_uEnergy_CSKey.Text) Or (Not IO.File.Exists(TextBox_uEnergy_CSKey.Text))) Then
            MessageBox.Show(Me, "CSR uEnergy: CSKey file not set or not retrievable, this might be required, skipping load step.", "LorroTro Automation Explorer")
            tmpCsKey = Nothing
        Else
            ' use the cs key file path
            tmpCsKey = Me.TextBox_uEnergy_CSKey.Text
        End If

        statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetOpen(Me.ComboBox_uEnergy_Transport.Text, tmpCsKey, handle)

        ret = ret & statusCode.ToString

        ' Each report line pads the status to three characters, e.g. status 5 becomes "  5: "
        ' followed by the text from UE_ReturnErrorMessage.
        testError = testError & "Open: " & vbTab & vbTab & statusCode.ToString().PadLeft(statusWidth) & ": " & CSR_USB_Shell.UE_ReturnErrorMessage(statusCode)
        returnedPackets = 1

        If (handle <> IntPtr.Zero) Then
            '/* This block will showcase the API usage for test mode
            ' *signals */

            cacheLevel = Byte.Parse(Me.ComboBox_csCache.Text)
            ' if firmware file isn't set or not found, skip step
            If (TextBox_uEnergy_FirmwareFile.Text.Equals(defaultxbvFirmwareValue) Or String.IsNullOrEmpty(TextBox_uEnergy_FirmwareFile.Text) Or (Not IO.File.Exists(TextBox_uEnergy_FirmwareFile.Text))) Then
                ' A missing firmware file only skips this step; the radio steps still run on the
                ' open handle.
                MessageBox.Show(Me, "CSR uEnergy: Firmware file not set or not retrievable, skipping uploading the firmware step.", "LorroTro Automation Explorer")
                testError = testError & vbCrLf & "Load Firmware: " & vbTab & "Skipped"
            Else
                statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetLoadPtFirmware(handle, TextBox_uEnergy_FirmwareFile.Text, cacheLevel)
                ret = ret & ", " & statusCode.ToString

                testError = testError & vbCrLf & "Load Firmware: " & vbTab & statusCode.ToString().PadLeft(statusWidth) & ": " & CSR_USB_Shell.UE_ReturnErrorMessage(statusCode)

            End If

            ' set the Tx and Rx params
            ' Tx
            channel = 1
            ' Fixed test settings: channel 1, length 37, payload 0; the same channel is reused for
            ' the RX start so TX and RX use one setting.
            txLength = 37
            txPayload = 0
            ' Rx
            rssiAverage = 1
            ' These presets go into uetRadRxGetResults together with returnedPackets; only
            ' returnedPackets appears in the final message.
            reserved = 1

            '/* start a continuous carrier wave */
            statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetRadTxStart(handle, channel, txLength, txPayload, 10000)
            ret = ret & ", " & statusCode.ToString

            testError = testError & vbCrLf & "TX Start: " & vbTab & vbTab & statusCode.ToString().PadLeft(statusWidth) & ": " & CSR_USB_Shell.UE_ReturnErrorMessage(statusCode)

            '/* stop whatever was happening */
            statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetRadStop(handle)
            ret = ret & ", " & statusCode.ToString

            testError = testError & vbCrLf & "Stop: " & vbTab & vbTab & statusCode.ToString().PadLeft(statusWidth) & ": " & CSR_USB_Shell.UE_ReturnErrorMessage(statusCode)

            '/* receive a nominally generated stream, (the same as above
            '* output */
            '/* ideally at the same frequency */
            statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetRadRxStart(handle, channel)
            ret = ret & ", " & statusCode.ToString

            testError = testError & vbCrLf & "RX Start: " & vbTab & vbTab & statusCode.ToString().PadLeft(statusWidth) & ": " & CSR_USB_Shell.UE_ReturnErrorMessage(statusCode)

            '/* retrieve and analyze */
            statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetRadRxGetResults(handle, returnedPackets, rssiAverage, reserved)
            ret = ret & ", " & statusCode.ToString

            testError = testError & vbCrLf & "RX Get Results: " & vbTab & statusCode.ToString().PadLeft(statusWidth) & ": " & CSR_USB_Shell.UE_ReturnErrorMessage(statusCode)

            '/* end */
            statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetRadStop(handle)
            ret = ret & ", " & statusCode.ToString

            testError = testError & vbCrLf & "Stop: " & vbTab & vbTab & statusCode.ToString().PadLeft(statusWidth) & ": " & CSR_USB_Shell.UE_ReturnErrorMessage(statusCode)

            ' Close is called only inside this block, so a zero handle never reaches uetClose
            ' here, unlike Upload.
            statusCode = CSR_USB_Shell.CSR_TEDirect_uEnergy_uetClose(handle)
            ret = ret & ", " & statusCode.ToString

            testError = testError & vbCrLf & "Close: " & vbTab & vbTab & statusCode.ToString().PadLeft(statusWidth) & ": " & CSR_USB_Shell.UE_ReturnErrorMessage(statusCode)

        End If

        ' The message is chosen by the handle value after the block, so a successful open reports
        ' as connected even when later steps returned errors.
        If handle <> IntPtr.Zero Then
            MessageBox.Show(Me, "Successfully connected. Handle: " & handle.ToString() & vbCrLf & " Status Code: " & ret & vbCrLf & " Returned Packets: " & returnedPackets.ToString & vbCrLf & vbCrLf & testError, "LorroTro Automation Explorer")
        Else
            ' if handle = 0, than overrite returnedPackets to 0, bc we do not get a valid packet in this case
            If returnedPackets = 1 Then
                returnedPackets = 0
            End If
            MessageBox.Show(Me, "Failed to connect. Handle: " & handle.ToString() & vbCrLf & " Status Code: " & ret & vbCrLf & " Returned Packets: " & returnedPackets.ToString & vbCrLf & vbCrLf & testError, "LorroTro Automation Explorer")
        End If

    End Sub

    Private Sub TextBox_uEnergy_CSkey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_uEnergy_CSKey.Click

        Dim fdCSKeyFile As OpenFileDialog = New OpenFileDialog()

        ' Restricts the picker to .xml key files; the chosen folder is remembered separately from
        ' the firmware folder.
        fdCSKeyFile.Filter = "uEnergy Firmware File (*.xml)|*.xml"
        fdCSKeyFile.InitialDirectory = defaultDirectoryCSKey
        fdCSKeyFile.RestoreDirectory = True
        fdCSKeyFile.Multiselect = False
        If fdCSKeyFile.ShowDialog() = DialogResult.OK Then
            TextBox_uEnergy_CSKey.Text = fdCSKeyFile.FileName
            defaultDirectoryCSKey = System.IO.Directory.GetParent(fdCSKeyFile.FileName).FullName
        End If
    End Sub

    ''' <summary>
    ''' Saves the current settings and closes the form.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Placeholders are saved as empty strings, so the next loadInterface shows the placeholder
        ' again instead of treating it as a path.
        If TextBox_uEnergy_CSKey.Text = defaultCsKeyValue Then
            TextBox_uEnergy_CSKey.Text = ""
        End If
        If TextBox_uEnergy_FirmwareFile.Text = defaultxbvFirmwareValue Then
            TextBox_uEnergy_FirmwareFile.Text = ""
        End If
        ' Int32.Parse throws on non-numeric cache text before anything is saved, and the form then
        ' stays open.
        CSR_USB_Shell.UE_SaveConnectionString(Me.ComboBox_uEnergy_Transport.Text, Me.TextBox_uEnergy_CSKey.Text, Me.TextBox_uEnergy_FirmwareFile.Text, Int32.Parse(Me.ComboBox_csCache.Text))
        Me.Close()
    End Sub
End Class
