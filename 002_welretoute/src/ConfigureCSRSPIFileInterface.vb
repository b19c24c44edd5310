''' <summary>
''' Windows form for picking a CSR SPI transport string, probing it with a short BLE radio test and
''' storing it. On construction, the last saved connection from CSR_USB_Shell.SPI_LoadConnection
''' becomes the only combo box entry, and the Query button replaces the list with transports
''' returned by SPI_QueryDevice. Clicking Button_Save opens a test engine on the chosen string, runs
''' a fixed transmit and receive start/stop sequence, reads the BLE packet count, closes the handle,
''' saves the string and reports each status code. Clicking Button_Cancel saves any non-empty
''' selection and closes the form.
''' </summary>
Public Class ConfigureCSRSPIFileInterface
    Dim sConfigFile As String = ""
    Dim defaultDirectory As String = "C:\Program Files\CSR\"
    Dim defaultDirectoryCSKey As String = "C:\Program Files\CSR\"
    ''' <summary>
    ''' Holds the transport strings from the most recent query, which become the combo box items.
    ''' </summary>
    Dim transportationList() As String

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Text = "CSR SPI - Launch Configuration"


        ' loadInterface must run after InitializeComponent because it uses ComboBox1.
        loadInterface()

    End Sub

    Private Sub loadInterface()
        Dim s As String

        ' Only a non-empty loaded string is added; otherwise the combo box stays empty and the
        ' user must query before testing.
        s = CSR_USB_Shell.SPI_LoadConnection()

        ComboBox1.Items.Clear()

        If Not String.IsNullOrEmpty(s) Then
            ComboBox1.Items.Add(s)
            ComboBox1.Text = s
        End If
    End Sub

    ''' <summary>
    ''' Wired to Button_Save's click, so the save button runs this test and also saves the
    ''' selection.
    ''' </summary>
    Private Sub Button_Test_Click(sender As Object, e As EventArgs) Handles Button_Save.Click
        ' Run a little test to see if things are working properly.

        Dim hTestEngine As Integer
        Dim statusWidth As Integer
        Dim errorCodeInt As Integer = 0
        Dim errorLog As String = ""
        Dim errorString As String = ""
        Dim numPackets As UInt16

        ' Or evaluates both sides, and either an empty list or empty text stops the test before
        ' any device call.
        If ComboBox1.Items.Count = 0 Or ComboBox1.Text = "" Then
            MessageBox.Show(Me, "Error CSR SPI: Please select a CSR interface. Use Query to refresh the list of CSR devices.", "LorroTro Automation Explorer")
            Return
        End If

        ' A handle of 0 means opening failed. Any other value is used for every later call and
        ' released by closeTestEngine.
        hTestEngine = CSR_TEDirect_SPI_openTestEngineSpiTrans(ComboBox1.Text, 0)

        ' Pads each code to three characters so the report columns line up, e.g. 0 becomes "  0".
        statusWidth = 3
        numPackets = 1

        'If connecting, read the error codes
        If (hTestEngine <> 0) Then
            ' radiotestBle is called with these command values in turn: 2, 0, 1, 0. Each call uses
            ' channel 1, txLength 37 and txPayload 0.
            Dim commandStop As UInt16 = 0
            Dim commandRxStart As UInt16 = 1
            Dim commandTxStart As UInt16 = 2
            Dim channel As Byte = 1
            Dim txLength As Byte = 37
            Dim txPayload As Byte = 0
            Dim countTimeout As Integer = 1000

            ' errorLog gathers the handle, then each return code separated by commas, e.g. handle
            ' 5 with all codes 0 gives "5, 0, 0, 0, 0, 0, 0". errorString gets one tabbed line per
            ' step.
            errorLog &= hTestEngine.ToString()
            errorString &= "Open Handle: " & vbTab & vbTab & hTestEngine.ToString().PadLeft(statusWidth) & ": Success"


            errorCodeInt = CSR_TEDirect_SPI_radiotestBle(hTestEngine, commandTxStart, channel, txLength, txPayload)
            errorLog &= ", " & errorCodeInt.ToString()
            errorString &= vbCrLf & "TX Start: " & vbTab & vbTab & errorCodeInt.ToString().PadLeft(statusWidth) & ": " & SPI_ReturnErrorMessage(errorCodeInt)

            errorCodeInt = CSR_TEDirect_SPI_radiotestBle(hTestEngine, commandStop, channel, txLength, txPayload)
            errorLog &= ", " & errorCodeInt.ToString()
            errorString &= vbCrLf & "TX Stop: " & vbTab & vbTab & errorCodeInt.ToString().PadLeft(statusWidth) & ": " & SPI_ReturnErrorMessage(errorCodeInt)

            errorCodeInt = CSR_TEDirect_SPI_radiotestBle(hTestEngine, commandRxStart, channel, txLength, txPayload)
            errorLog &= ", " & errorCodeInt.ToString()
            errorString &= vbCrLf & "RX Start: " & vbTab & vbTab & errorCodeInt.ToString().PadLeft(statusWidth) & ": " & SPI_ReturnErrorMessage(errorCodeInt)

            errorCodeInt = CSR_TEDirect_SPI_radiotestBle(hTestEngine, commandStop, channel, txLength, txPayload)
            errorLog &= ", " & errorCodeInt.ToString()
            errorString &= vbCrLf & "RX Stop: " & vbTab & vbTab & errorCodeInt.ToString().PadLeft(statusWidth) & ": " & SPI_ReturnErrorMessage(errorCodeInt)


            ' The packet total shown later is whatever numPackets holds after this call, starting
            ' from the preset 1.
            errorCodeInt = CSR_TEDirect_SPI_hqGetBleRxPktCount(hTestEngine, countTimeout, numPackets)
            errorLog &= ", " & errorCodeInt.ToString()
            errorString &= vbCrLf & "RX Packets: " & vbTab & vbTab & errorCodeInt.ToString().PadLeft(statusWidth) & ": " & SPI_ReturnErrorMessage(errorCodeInt)

            errorCodeInt = CSR_TEDirect_SPI_closeTestEngine(hTestEngine)
            errorLog &= ", " & errorCodeInt.ToString()
            errorString &= vbCrLf & "Close: " & vbTab & vbTab & errorCodeInt.ToString().PadLeft(statusWidth) & ": " & SPI_ReturnErrorMessage(errorCodeInt)
        End If

        'Save the user input for a particular usb entry
        If Not String.IsNullOrEmpty(ComboBox1.Text) Then SPI_SaveConnectionString(ComboBox1.Text)

        'Tell the user if they can or cannot connect
        If (hTestEngine <> 0) Then
            MessageBox.Show(Me, "Successfully connected. Handle: " & hTestEngine.ToString() & vbCrLf & " Status Code: " & errorLog & vbCrLf & " Returned Packets: " & numPackets.ToString() & vbCrLf & vbCrLf & errorString, "LorroTro Automation Explorer")
        Else
            ' On failure no count was read, so the preset 1 is shown as 0. errorLog stays empty,
            ' and errorString gets only this line, with no leading line break.
            If numPackets = 1 Then numPackets = 0
            errorString &= "Open Handle: " & vbTab & vbTab & hTestEngine.ToString().PadLeft(statusWidth) & ": Error"

            MessageBox.Show(Me, "Failed to connect. Handle: " & hTestEngine.ToString() & vbCrLf & " Status Code: " & errorLog & vbCrLf & " Returned Packets: " & numPackets.ToString() & vbCrLf & vbCrLf & errorString, "LorroTro Automation Explorer")
        End If
    End Sub

   
    ''' <summary>
    ''' Wired to Button_Cancel: saves the current text, if any, then closes the form without
    ''' testing.
    ''' </summary>
    Private Sub Button_Save_Click(sender As Object, e As EventArgs) Handles Button_Cancel.Click

        'Save the user input for a particular usb entry
        If Not String.IsNullOrEmpty(ComboBox1.Text) Then SPI_SaveConnectionString(ComboBox1.Text)

        Close()
    End Sub

    Private Sub Button_Query_Click(sender As Object, e As EventArgs) Handles Button_Query.Click
        Dim List() As String

        ' Both arrays start zero-length rather than Nothing before being passed to
        ' SPI_QueryDevice.
        ReDim List(-1)
        ReDim transportationList(-1)

        SPI_QueryDevice(List, transportationList)

        ComboBox1.Items.Clear()
        ComboBox1.Text = ""

        ' The list is filled only when the first entry is non-empty, and that entry becomes the
        ' selection. The message below still reports the full array length.
        If transportationList.Length > 0 AndAlso Not String.IsNullOrEmpty(transportationList(0)) Then
            ComboBox1.Items.AddRange(transportationList)
            ComboBox1.Text = ComboBox1.Items(0)
        End If

        MessageBox.Show(Me, "Found " & transportationList.Length.ToString() & " CSR devices.", "LorroTro Automation Explorer")
    End Sub

End Class
