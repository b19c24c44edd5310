''' <summary>
''' Lets the user pick a CSR USB device, run a short BLE radio test on it through CSR_USB_Shell, and
''' keep the chosen connection string. The constructor seeds the combo box with the one stored
''' connection from USB_LoadConnection, and Query replaces that list with every device currently
''' found. The Button_Save handler runs the test and shows the handle, a packed status code and the
''' received packet count. Cancel stores the combo box text, if any, before closing, so the
''' selection is kept on that path.
''' </summary>
Public Class ConfigureCSRUSBFileInterface


    'private string values that define our command line info
    Private sConfigFile As String = ""

    Private defaultDirectory As String = "C:\Program Files\CSR\"
    Private defaultDirectoryCSKey As String = "C:\Program Files\CSR\"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "CSR USB - Launch Configuration"
        loadInterface()

    End Sub

    Private Sub loadInterface()
        Dim sDevTested As String
        'get the list of connected device
        sDevTested = CSR_USB_Shell.USB_LoadConnection
        'set the combo box to only holds the tested device
        ComboBox1.Items.Clear()

        ' An empty stored connection leaves the combo box empty, so the test button refuses to run
        ' until Query fills it.
        If (Not String.IsNullOrEmpty(sDevTested)) Then
            ComboBox1.Items.Add(sDevTested)
            ComboBox1.Text = sDevTested
        End If

    End Sub

    Private Sub Button_Test_Click(sender As System.Object, e As System.EventArgs) Handles Button_Save.Click


        ' Both checks are needed: the list may be filled while the editable text has been cleared.
        If (ComboBox1.Items.Count = 0) Or (ComboBox1.Text = "") Then
            MessageBox.Show(Me, "Error CSR USB: Please select a CSR interface. Use Query to refresh the list of CSR devices.", "LorroTro Automation Explorer")
        Else
            Dim interfaceHandle As Integer
            Dim interfaceType As Integer = 2
            Dim interfaceConnect As String = ComboBox1.Text
            Dim dataRate As UInteger = 0
            Dim retryTimeOut As Integer = 1000
            Dim usbTimeOut As Integer = 2000
            Dim errorVal As Integer = 0
            Dim bleRxPktCount As UShort = 1

            interfaceHandle = CSR_USB_Shell.CSR_TEDirect_USB_openTestEngine(interfaceType, interfaceConnect, dataRate, retryTimeOut, usbTimeOut)

            ' Any nonzero handle counts as an open engine. Zero skips every radio call, so
            ' errorVal stays 0.
            If interfaceHandle Then
                Dim commandTxStart As UShort = 2
                Dim commandStop As UShort = 0
                Dim commandRxStart As UShort = 1
                Dim channel As Byte = 1
                Dim txLength As Byte = 37
                Dim txPayload As Byte = 0
                Dim handle As Long = interfaceHandle
                Dim countTimeout As Integer = 1000

                ' Each result is pushed one decimal place left before the next is added, giving
                ' one digit per call in the order Tx start, stop, Rx start, stop, packet count,
                ' close. For example, results 0,0,0,0,1,0 give 10. The digits only read cleanly
                ' while each result is a single digit.
                errorVal = CSR_USB_Shell.CSR_TEDirect_USB_radiotestBle(handle, commandTxStart, channel, txLength, txPayload)
                errorVal = errorVal * 10
                errorVal = errorVal + CSR_USB_Shell.CSR_TEDirect_USB_radiotestBle(handle, commandStop, channel, txLength, txPayload)
                errorVal = errorVal * 10
                errorVal = errorVal + CSR_USB_Shell.CSR_TEDirect_USB_radiotestBle(handle, commandRxStart, channel, txLength, txPayload)
                errorVal = errorVal * 10
                errorVal = errorVal + CSR_USB_Shell.CSR_TEDirect_USB_radiotestBle(handle, commandStop, channel, txLength, txPayload)
                errorVal = errorVal * 10
                errorVal = errorVal + CSR_USB_Shell.CSR_TEDirect_USB_hqGetBleRxPktCount(handle, countTimeout, bleRxPktCount)
                errorVal = errorVal * 10
                errorVal = errorVal + CSR_USB_Shell.CSR_TEDirect_USB_closeTestEngine(interfaceHandle)

            End If

            If interfaceHandle Then
                MessageBox.Show(Me, "Successfully connected. Handle: " & interfaceHandle.ToString & " Status Code: " & errorVal.ToString & " Returned Packets: " & bleRxPktCount.ToString, "LorroTro Automation Explorer")
            Else
                ' No radio call ran on this path, so the count still holds its starting value of
                ' 1. Zeroing it keeps the failure report from showing a packet.
                If (bleRxPktCount = 1) Then
                    bleRxPktCount = 0

                End If
                MessageBox.Show(Me, "Failed to connect. Handle: " & interfaceHandle.ToString & " Status Code: " & errorVal.ToString & " Returned Packets: " & bleRxPktCount.ToString, "LorroTro Automation Explorer")
            End If
        End If

    End Sub

    Private Sub Button_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Button_Cancel.Click


        If (Not String.IsNullOrEmpty(ComboBox1.Text)) Then
            CSR_USB_Shell.USB_SaveConnectionString(ComboBox1.Text)
        End If

        Me.Close()

    End Sub

    Private Sub Button_Query_Click(sender As System.Object, e As System.EventArgs) Handles Button_Query.Click
        Dim connectedDevices As List(Of String)

        ComboBox1.Items.Clear()

        'check if dev is connected
        connectedDevices = CSR_USB_Shell.USB_QueryDevice
        ' Text is set on every pass, so the last device returned ends up selected.
        For Each device As String In connectedDevices
            ComboBox1.Items.Add(device)
            ComboBox1.Text = device
        Next
        MessageBox.Show("Found " & connectedDevices.Count.ToString & " CSR devices.", "LorroTro Automation Explorer")

    End Sub


End Class
