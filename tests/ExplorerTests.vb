Imports System.IO
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The Automation Explorer (cOUT_Command_Definition_Dialog) on the OUT command tree, opened as
''' the host opens it and driven through its controls: the job, then the rules it rests on.
''' </summary>
<Collection("Explorer")>
Public Class ExplorerTests
    Implements IDisposable

    ''' <summary>
    ''' Zero-based row indexes into the interface grid (table 1).
    ''' EachEditButtonOpensTheDialogOfItsInterface loops from row 3 up to Ssh, so changing Ssh
    ''' changes how many edit buttons that test clicks.
    ''' </summary>
    Private Const Ssh As Integer = 8, SerialHci As Integer = 1, Adb As Integer = 4   ' interface rows
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own fresh folder of config
    ''' files. Dispose deletes it.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "explorer-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The dialog last shown by Open. Find and every helper built on it search only this form.
    ''' </summary>
    Private mDialog As cOUT_Command_Definition_Dialog

    Public Sub New()
        ' The globals point at this test's folder before the tree is built, so the build and every
        ' later loadInterfaceTreeFromFile use this folder.
        GiveConfigFiles(mFolder)
        Tree_Interface.buildInterfaceTreeNew()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mDialog IsNot Nothing Then mDialog.Dispose()
        ' The export step of the first test sets gsOutCode. Clearing it here, and rebuilding the
        ' tree, keeps that test's edits from leaking into the next test.
        gsOutCode = ""
        Tree_Interface.buildInterfaceTreeNew()
        ' Deleted recursively and last, so the folder goes together with anything the dialog
        ' exported into it.
        Directory.Delete(mFolder, True)
    End Sub

    ''' <summary>
    ''' Points the link configuration paths and the tree folder at folder and writes each file
    ''' there through the library's own save functions, so no dialog opens on a message box.
    ''' </summary>
    Private Shared Sub GiveConfigFiles(ByVal folder As String)
        Directory.CreateDirectory(folder)
        ' The separator is appended once, so every path below is a plain concatenation. A test can
        ' also build gsTreeFolderPath & "exported.xml" and land inside this folder.
        folder &= Path.DirectorySeparatorChar
        gsTreeFolderPath = folder
        gsBtcliConfigPath = folder & "BTCLI_Config.xml"
        gsAdbConfigPath = folder & "ADB_Config.xml"
        gsSSH_ConfigPath = folder & "SSH_Config.xml"
        gsCSRUSB_ConfigPath = folder & "CSRUSB_Config.xml"
        gsCSRSPI_ConfigPath = folder & "CSRSPI_Config.xml"
        gsCSRUE_ConfigPath = folder & "CSRuEnergy_Config.xml"
        ' The btcli and adb files are written as CommandInterface objects. The SSH and CSR files
        ' go through their shell modules' own save functions.
        WriteConfigurationToXml(gsBtcliConfigPath, New CommandInterface("btcli", "", 5))
        WriteConfigurationToXml(gsAdbConfigPath, New CommandInterface("adb", "shell", 5))
        SSH_Shell.SSH_SaveConfiguration("127.0.0.1", "outtest", "", True)
        CSR_USB_Shell.USB_SaveConnectionString("")
        CSR_USB_Shell.SPI_SaveConnectionString("")
        CSR_USB_Shell.UE_SaveConnectionString("", "", "", 1)
    End Sub

    ''' <summary>
    ''' Loads the tree from its file and shows the dialog on it, on the USB interface.
    ''' </summary>
    Private Sub Open()
        ' Disposing the previous dialog first leaves only one explorer form open, and that matters
        ' to helpers that scan Application.OpenForms.
        If mDialog IsNot Nothing Then mDialog.Dispose()
        ' The tree is reloaded from disk, so a reopened dialog shows only what Save & Exit wrote,
        ' not edits kept in memory.
        Tree_Interface.loadInterfaceTreeFromFile()
        mDialog = New cOUT_Command_Definition_Dialog(cOUT_Command_Definition_Dialog.HW_USB, False)
        mDialog.Show()
        ' Pumps pending messages so that selection and layout handlers have run before a test
        ' reads the grids or boxes.
        Application.DoEvents()
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
        ' Searches nested controls too. Index (0) throws if no control has the name, and the cast
        ' throws if the control is of another type.
        Return CType(mDialog.Controls.Find(name, True)(0), T)
    End Function

    Private Function Grid(ByVal table As Integer) As DataGridView
        ' table is 1-based: 1 is interfaces, 2 commands, 3 steps. Any other value falls outside
        ' the array and throws.
        Return Find(Of DataGridView)({"DataGridView_1Interface", "DataGridView_2Command", "DataGridView_3Step"}(table - 1))
    End Function

    Private Function Box(ByVal name As String) As TextBox
        Return Find(Of TextBox)("TextBox_" & name)
    End Function

    Private Sub Click(ByVal name As String)
        Find(Of Button)(name).PerformClick()
        Application.DoEvents()
    End Sub

    Private Sub SelectRow(ByVal table As Integer, ByVal row As Integer)
        ' Moving CurrentCell raises the grid's selection events as a user's click would, so the
        ' other tables and the boxes follow.
        Grid(table).CurrentCell = Grid(table).Rows(row).Cells(0)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The colour of a command's status icon: "green", "red" or "none".
    ''' </summary>
    Private Function Mark(ByVal row As Integer) As String
        ' Samples the icon bitmap in column 1 of the command grid at pixel (8, 8), so the cell
        ' value must be a Bitmap at least 9 pixels square.
        Dim c As Color = CType(Grid(2).Rows(row).Cells(1).Value, Bitmap).GetPixel(8, 8)
        ' One channel must beat the other by more than 100. For example R=34, G=177 gives 177 >
        ' 134, so "green"; R=200, G=150 matches neither test, so "none".
        Return If(c.G > c.R + 100, "green", If(c.R > c.G + 100, "red", "none"))
    End Function

    ''' <summary>
    ''' Clicks File, Import (0) or Export (1), and the Open or Save button of the file dialog.
    ''' </summary>
    Private Sub FileMenu(ByVal item As Integer)
        ' A Forms timer ticks through the message loop that the modal dialog runs, so it can press
        ' that dialog's button from inside ShowDialog.
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                   ' Until a modal form appears the tick does nothing, and the
                                   ' timer keeps polling every 100 ms.
                                   If dialog Is Nothing Then Return
                                   ' Disposing stops the timer, so each call presses exactly one
                                   ' dialog.
                                   timer.Dispose()
                                   CType(dialog.AcceptButton, Button).PerformClick()
                               End Sub
        ' Started before the menu click, because PerformClick does not return until the modal
        ' dialog closes.
        timer.Start()
        ' Items(0) is the File menu; the drop-down index picks Import (0) or Export (1).
        CType(mDialog.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems(item).PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub ShowsTheTreeKeepsAnEditedStepAndImportsWhatItExported()
        Open()
        ' Only the first nine interface names must match the grid rows, in order.
        Assert.Equal(cOUT_Command_Definition_Dialog.InterfaceNameList.Take(9), Grid(1).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
        Assert.Equal(Tree_Interface.CommandNameList, Grid(2).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
        Assert.Equal({"0x030C00", "0x0EXXXXXXXX00"}, {Box("Send").Text, Box("Receive").Text})

        SelectRow(1, Ssh)
        SelectRow(2, 2)
        Box("Send").Text = "hcitool cmd 3 1A 2"
        ' Save & Exit both hides the dialog and writes the tree. Open reloads the tree from file,
        ' so the check after reopening shows the edit persisted.
        Click("Button_Form_SaveExit")
        Assert.False(mDialog.Visible)
        Open()
        SelectRow(1, Ssh)
        SelectRow(2, 2)
        Assert.Equal("hcitool cmd 3 1A 2", Box("Send").Text)

        ' gsOutCode names the export file: "exported" becomes gsTreeFolderPath & "exported.xml".
        gsOutCode = "exported"
        FileMenu(1)
        Assert.True(File.Exists(gsTreeFolderPath & "exported.xml"))
        ' This unsaved change is committed by moving rows, so the import must overwrite it with
        ' the exported text.
        Box("Send").Text = "changed"
        SelectRow(2, 0)
        FileMenu(0)
        SelectRow(2, 2)
        Assert.Equal("hcitool cmd 3 1A 2", Box("Send").Text)
    End Sub

    <Fact>
    Public Sub TestMarksGreenWhenTheLinkAnswersAndRedWithItsErrorWhenNothingIsBehindIt()
        gsSerialConfigPath = Path.Combine(mFolder, "Serial_Config.xml")
        WriteConfigurationToXml(gsSerialConfigPath, New CommPort(250, 115200, 8, 1, 0, True, 1000))   ' no COM250
        Open()
        Click("Button_Test")                     ' USB Reset: the controller stand-in answers
        Assert.Equal("green", Mark(0))
        Assert.Contains("Received: 0x0E0401030C00", Box("Log").Text)
        SelectRow(1, SerialHci)
        Click("Button_Test")
        Assert.Equal("red", Mark(0))
        Assert.Contains("System.IO.IOException", Box("Log").Text)
        ' The tree keeps the failure as well: status 2, matching the red icon.
        Assert.Equal(2, Tree_Interface.tree.selectTree_Interface("Serial - HCI").selectInterfaceCommand(0).iStatus)
    End Sub

    <Fact>
    Public Sub ACommandWhoseFirstStepFailsStaysFailedWhenALaterStepPasses()
        Open()
        Dim usbReset As cCommand = Tree_Interface.tree.selectTree_Interface("USB").selectInterfaceCommand(0)
        ' The step is added straight to the tree, and the dialog does not see it yet.
        usbReset.stepList.Add(New cStep With {.sSend = "0x030C00", .sReceive = "0x0EXXXXXXXX00"})
        SelectRow(2, 1)
        SelectRow(2, 0)                          ' the step table now holds both steps
        ' This edits the first step only; the step added above keeps the expected answer.
        Box("Receive").Text = "0x0F"             ' the first step expects another answer
        Click("Button_Test")
        Assert.Equal("red", Mark(0))
        ' Status 2 stays on the command even though its second step passes.
        Assert.Equal(2, usbReset.iStatus)
    End Sub

    <Fact>
    Public Sub StepsAreAddedAndDeletedExceptOnUsbAndSerialHci()
        Open()
        ' On USB, the interface Open selects, Add still leaves a single row.
        Click("Button_Row_Add")
        Assert.Equal(1, Grid(3).RowCount)
        SelectRow(1, SerialHci)
        Assert.False(Find(Of Button)("Button_Row_Delete").Enabled)
        SelectRow(1, Ssh)
        Click("Button_Row_Add")
        Assert.Equal(2, Grid(3).RowCount)
        Click("Button_Row_Delete")
        ' Deleting the sole remaining step leaves one blank step in both the grid and the tree.
        Click("Button_Row_Delete")               ' the last step is replaced by a blank one
        Dim steps As ArrayList = Tree_Interface.tree.selectTree_Interface("SSH").selectInterfaceCommand(0).stepList
        Assert.Equal({1, 1}, {Grid(3).RowCount, steps.Count})
        Assert.Equal({"", ""}, {Box("Send").Text, CType(steps(0), cStep).sSend})
    End Sub

    <Fact>
    Public Sub PlaceholdersFollowTheirInterfaceAndWaitClearsTheAnswer()
        Open()
        Click("Button_InsertResult")
        ' On USB the result placeholder is appended to the current receive text with the B form;
        ' on ADB below it takes the L form.
        Assert.Equal("0x0EXXXXXXXX00<RESULT,H,B,#>", Box("Receive").Text)
        SelectRow(1, Adb)
        Click("Button_InsertFreq")
        Click("Button_InsertResult")
        Assert.Equal({"hcitool cmd 3 3<F,H>", "HCI Event:<RESULT,H,L,#>"}, {Box("Send").Text, Box("Receive").Text})
        ' Wait fills Send and empties Receive.
        Click("Button_InsertWait")
        Assert.Equal({"<WAIT,#>", ""}, {Box("Send").Text, Box("Receive").Text})
    End Sub

    <Fact>
    Public Sub CancelDropsAnEditAndResetKeepsTheBoxesOutOfTheNewTree()
        Open()
        Box("Send").Text = "edited"
        ' Moving to another command row commits the box text into the in-memory tree before
        ' anything is saved.
        SelectRow(2, 1)
        Assert.Equal("edited", Tree_Interface.tree.selectTree_Interface("USB").selectInterfaceCommand(0).selectInterfaceCommandStep(0).sSend)
        Click("Button_Form_Cancel")
        ' Cancel restores the tree to its state before the dialog opened.
        Assert.Equal("0x030C00", Tree_Interface.tree.selectTree_Interface("USB").selectInterfaceCommand(0).selectInterfaceCommandStep(0).sSend)
        Open()
        Box("Send").Text = "edited"
        Click("Button_ResetDefault")
        Assert.Equal("0x030C00", Box("Send").Text)
        ' Reading the file back proves that Reset also rewrote the stored tree, not only the box.
        Tree_Interface.loadInterfaceTreeFromFile()
        Assert.Equal("0x030C00", Tree_Interface.tree.selectTree_Interface("USB").selectInterfaceCommand(0).selectInterfaceCommandStep(0).sSend)
    End Sub

    <Fact>
    Public Sub EachEditButtonOpensTheDialogOfItsInterface()
        Open()
        ' OnCellContentClick is protected, so reflection calls it with column 1, the edit-button
        ' column, of each interface row.
        Dim contentClick As MethodInfo = GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using closer As New ModalCloser()
            ' Rows 3 through 8 make six clicks, one for each expected entry below, in row order.
            For row As Integer = 3 To Ssh
                contentClick.Invoke(Grid(1), {New DataGridViewCellEventArgs(1, row)})
            Next
            Assert.Equal({"ConfigFileInterface: BTCLI - Launch Configuration", "ConfigFileInterfaceADB: ADB - Launch Configuration",
                          "ConfigureCSRUSBFileInterface: CSR USB - Launch Configuration", "ConfigureCSRSPIFileInterface: CSR SPI - Launch Configuration",
                          "ConfigureCSRuEnergy_FileInterface: CSR uEnergy - Launch Configuration", "ConfigureSSH_FileInterface: SSH - Launch Configuration"}, closer.Closed)
        End Using
    End Sub
End Class

''' <summary>
''' DisableParallelization keeps this collection from running alongside any other collection. The
''' tests change shared globals (the tree, gsOutCode, config paths) and drive forms on one thread.
''' </summary>
<CollectionDefinition("Explorer", DisableParallelization:=True)>
Public Class ExplorerCollection
End Class
