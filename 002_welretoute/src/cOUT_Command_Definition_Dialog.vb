' Implements a dialog for editing and running a three-level tree of interfaces, their commands and
' each command's steps, where a step holds Send and Receive text. Each level has its own grid, and
' selecting a row in one grid fills the next grid and then selects a row in it, down to the step
' whose text fills the two text boxes. Edits in the text boxes go back into the tree only through
' saveCommandToTree, which acts only when bFormInitialized is set and bCommandSaved is clear.
' Commands run step by step through sendAEOutCommand, and each step's verdict is folded into a
' status kept in the tree and shown as an icon in the command grid. The tree is written to or
' reloaded from file on Save/Exit and Cancel, or through the Import and Export menus.
Imports WupiEngineNet

Partial Public Class cOUT_Command_Definition_Dialog
   ''' <summary>
   ''' Outcome of one step or of a whole command. EMPTY means no step has produced a result yet, and
   ''' performCommand treats it like PASS when combining step results.
   ''' </summary>
   Private Enum SimpleVerdict
       PASS = 0
       FAIL = 1
       EMPTY = 2
   End Enum
   ''' <summary>
   ''' Picks which of the three grids selectCheckTableRow and indexCheckedAgainstTableRange work on:
   ''' Table1 for interfaces, Table2 for commands, Table3 for steps.
   ''' </summary>
   Public Enum eTableNumber
       Table1 = 0
       Table2
       Table3
   End Enum

   'Data members.
   Private DataGridView_1Interface_Initialized As Boolean = False
   ''' <summary>
   ''' These flags, together with the interface flag above, are cleared while a grid is being
   ''' refilled, so that grid's SelectionChanged handler ignores the row changes that clearing and
   ''' adding rows cause.
   ''' </summary>
   Private DataGridView_2Command_Initialized As Boolean = False
   Private DataGridView_3Step_Initialized As Boolean = False

   ''' <summary>
   ''' These are the current row of each grid, and they also serve directly as positions in the
   ''' tree's interface, command and step lists. They start at -1, which selectCheckTableRow clamps
   ''' to 0, so the first selection lands on row 0.
   ''' </summary>
   Private iInterfaceTableIndex As Integer = -1
   Private iCommandTableIndex As Integer = -1
   Private iStepTableIndex As Integer = -1
   ''' <summary>
   ''' Takes the same values as a command's iStatus: 0 for not run, 1 for passed, 2 for failed.
   ''' </summary>
   Private iStepStatus As Integer = 0

   ''' <summary>
   ''' Placeholder label texts, shown until a row of each grid has been selected.
   ''' </summary>
   Private sInterfaceString As String = "<Interface>"
   Private sCommandString As String = "<Command>"
   Private sStepString As String = "<Step>"

   ''' <summary>
   ''' saveCommandToTree writes only when bFormInitialized is True and bCommandSaved is False.
   ''' bFormInitialized becomes True the first time a step row is selected, and bCommandSaved is
   ''' False while the text boxes hold edits not yet written to the tree.
   ''' </summary>
   Private bFormInitialized As Boolean = False
   Private bCommandSaved As Boolean = False
   Private remoteInterfaceLoaded As Boolean = False

   'Constants.
   Private Const sButtonSuffix As String = "_Button"

   ''' <summary>
   ''' These are the display names of the hardware interfaces. They are compared with the text in
   ''' the interface grid and with the names of interfaces in the tree.
   ''' </summary>
   Public Const HW_USEPS As String = "USE PS"
   Public Const HW_USB As String = "USB"
   Public Const HW_RS232 As String = "Serial - HCI"
   Public Const HW_TwoWire As String = "Serial - Two-Wire"
   Public Const HW_BTCLI As String = "BTCLI"
   Public Const HW_ADB As String = "ADB"
   Public Const HW_CSRUSB As String = "CSR - USB"
   Public Const HW_CSRSPI As String = "CSR - SPI"
   Public Const HW_CSRuEnergy As String = "CSR - uEnergy"
   Public Const HW_SSH As String = "SSH"
   Public Const HW_Manual As String = "Manual"
   Public Const HW_SkipCommand As String = "Skip Command"

   ''' <summary>
   ''' These give column positions in the three grids. fillDataGridView1FromInterfaceList,
   ''' fillDataGridView2FromCommandList and fillDataGridView3FromStepList also pass the Name and
   ''' Step values as row 0 when they set the current cell.
   ''' </summary>
   Private Const DataGridView_1Interface_Index_Name As Integer = 0
   Private Const DataGridView_1Interface_Index_Config As Integer = 1
   Private Const DataGridView_2Command_Index_Name As Integer = 0
   Private Const DataGridView_2Command_Index_Status As Integer = 1
   Private Const DataGridView_3Step_Index_Step As Integer = 0
   Private Const DataGridView_3Step_Index_Send As Integer = 1
   Private Const DataGridView_3Step_Index_Receive As Integer = 2

   ''' <summary>
   ''' The interface names, in display order, shared by every instance of the dialog.
   ''' </summary>
   Public Shared InterfaceNameList() As String = {HW_USB, HW_RS232, HW_TwoWire, HW_BTCLI, HW_ADB, HW_CSRUSB, HW_CSRSPI, HW_CSRuEnergy, HW_SSH, HW_Manual, HW_SkipCommand}


   ''' <summary>
   ''' stringInterface names the interface to select when the dialog opens. InitializeComponent has
   ''' to run first because the grids filled at the end of this constructor are created there.
   ''' </summary>
   Public Sub New(ByVal stringInterface As String, ByVal remoteInterface As Boolean)
       InitializeComponent()

       ' Records the application's startup folder in the global gsStartPath.
       gsStartPath = Application.StartupPath
       If remoteInterface Then
           remoteInterfaceLoaded = True
       End If

       ' Creates the tree folder so the Import and Export file dialogs, which open there, have a
       ' folder to start in.
       If System.IO.Directory.Exists(gsTreeFolderPath) = False Then
           System.IO.Directory.CreateDirectory(gsTreeFolderPath)
       End If
       Initialize_SetOUTCommands(stringInterface)
   End Sub

#Region "Sub routines and functions"

   ''' <summary>
   ''' Copies the text boxes into the step at the current interface, command and step positions,
   ''' then refreshes that command's Send and Receive icons. The selection handlers call this before
   ''' they change an index, so edits always land in the step that was being shown.
   ''' </summary>
   Private Sub saveCommandToTree()
       'SAVE DATA VIEWS TO ARRAY LIST
       If bFormInitialized = True And bCommandSaved = False Then
           ' Each text is normalised to CRLF line breaks by first dropping every LF and then
           ' turning each CR into CRLF. For example, "A" CR LF CR LF "B" becomes "A" CR CR "B" and
           ' then "A" CRLF CRLF "B".
           CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sSend = (TextBox_Send.Text).Replace(vbLf, "").Replace(vbCr, vbCrLf)
           CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sReceive = (TextBox_Receive.Text).Replace(vbLf, "").Replace(vbCr, vbCrLf)

           ' A single Replace pass is not enough, because three CRLFs in a row become two after
           ' one pass. The loop repeats until neither string holds a blank line, so the earlier
           ' example ends as "A" CRLF "B". Each pass shortens any string that still holds a blank
           ' line, so the loop ends.
           While (CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sSend.Contains(vbCrLf + vbCrLf) Or CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sReceive.Contains(vbCrLf + vbCrLf))
               CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sSend = CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sSend.Replace(vbCrLf + vbCrLf, vbCrLf)
               CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sReceive = CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sReceive.Replace(vbCrLf + vbCrLf, vbCrLf)
           End While
           ' Marks the text as saved, so later calls from the cascading selection handlers do not
           ' write it again.
           bCommandSaved = True


           ' Updates the icons in the existing rows instead of rebuilding the grid, so the current
           ' step row stays selected.
           updateDataGridView3FromStepList(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList)
       End If
   End Sub

   ''' <summary>
   ''' Fills the interface grid and selects the named interface, which cascades through the
   ''' selection handlers to fill the command and step grids. If the name is not found and the
   ''' returned index falls outside the grid, selectCheckTableRow falls back to row 0.
   ''' </summary>
   Private Sub Initialize_SetOUTCommands(ByVal stringInterface As String)
       fillDataGridView1FromInterfaceList(Tree_Interface.tree.interfaceList)

       Dim iResult As Integer
       iResult = Tree_Interface.tree.selectTree_InterfaceIndex(stringInterface)
       ' Set before the cascade starts, so the first handlers do not copy the still-empty text
       ' boxes into a step of the freshly loaded tree.
       bCommandSaved = True
       selectCheckTableRow(iResult, eTableNumber.Table1)
   End Sub

   Private Sub Update_txtBox_Send(ByVal command As String)
       Me.TextBox_Send.Text = command
   End Sub

   Private Sub Update_txtBox_Receive(ByVal command As String)
       Me.TextBox_Receive.Text = command
   End Sub

   ''' <summary>
   ''' Replaces the whole log text rather than appending to it, unlike Log2TextBox.
   ''' </summary>
   Private Sub Update_txtBox_Received(ByVal command As String)
       Me.TextBox_Log.Text = command
   End Sub

   Private Sub Update_Label_InterfaceCommand()
       Me.Label_Interface.Text = sInterfaceString
       Me.Label_Command.Text = sCommandString
       Me.Label_Step.Text = sStepString
   End Sub

   ''' <summary>
   ''' Clamps index to the grid's rows, makes that row current, and then calls the grid's selection
   ''' handler directly. The direct call makes sure the dependent grid is filled even when setting
   ''' CurrentCell raises no selection change of its own. Because index is passed ByRef, a caller's
   ''' field such as iStepTableIndex is corrected in place, for example from -1 to 0.
   ''' </summary>
   Private Sub selectCheckTableRow(ByRef index As Integer, ByVal table As eTableNumber)
       indexCheckedAgainstTableRange(index, table)

       'Select the row based on table and index given.
       Select Case table
           Case eTableNumber.Table1
               Me.DataGridView_1Interface.CurrentCell = Me.DataGridView_1Interface.Rows(index).Cells(DataGridView_1Interface_Index_Name)
               DataGridView_1Interface_SelectionChanged(Me, New DataGridViewCellEventArgs(DataGridView_1Interface_Index_Name, index))
           Case eTableNumber.Table2
               Me.DataGridView_2Command.CurrentCell = Me.DataGridView_2Command.Rows(index).Cells(DataGridView_2Command_Index_Name)
               DataGridView_2Command_SelectionChanged(Me, New DataGridViewCellEventArgs(DataGridView_2Command_Index_Name, index))
           Case eTableNumber.Table3
               Me.DataGridView_3Step.CurrentCell = Me.DataGridView_3Step.Rows(index).Cells(DataGridView_3Step_Index_Step)
               ' For the step grid, the whole row is also marked selected, not just its current
               ' cell.
               Me.DataGridView_3Step.Rows(index).Selected = True
               DataGridView_3Step_SelectionChanged(Me, New DataGridViewCellEventArgs(DataGridView_3Step_Index_Step, index))
           Case Else
               Me.DataGridView_1Interface.CurrentCell = Me.DataGridView_1Interface.Rows(index).Cells(DataGridView_1Interface_Index_Name)
               DataGridView_1Interface_SelectionChanged(Me, New DataGridViewCellEventArgs(DataGridView_1Interface_Index_Name, index))
       End Select
       ' Lets the form repaint between selections. This matters during performCommand, which
       ' selects a row for every step it runs.
       Application.DoEvents()
   End Sub

   ''' <summary>
   ''' Opens the configuration dialog for the interface on the clicked row. The RowIndex &gt; -1
   ''' test skips clicks on the header row. Any exception from building or showing a dialog is
   ''' written to the log.
   ''' </summary>
   Private Sub DataGridView_1Interface_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView_1Interface.CellContentClick
       Try
           If e.ColumnIndex = DataGridView_1Interface.Columns.Item("Configure").Index And e.RowIndex > -1 Then
               Dim interfaceName As String = CStr(DataGridView_1Interface.Rows(e.RowIndex).Cells(DataGridView_1Interface_Index_Name).Value)
               If interfaceName.Equals(HW_CSRUSB) Then
                   Dim dialog As New ConfigureCSRUSBFileInterface()
                   dialog.ShowDialog()
               ElseIf interfaceName.Equals(HW_CSRSPI) Then
                   Dim dialog As New ConfigureCSRSPIFileInterface()
                   dialog.ShowDialog()
               ElseIf interfaceName.Equals(HW_CSRuEnergy) Then
                   Dim dialog As New ConfigureCSRuEnergy_FileInterface()
                   dialog.ShowDialog()
               ElseIf interfaceName.Equals(HW_ADB) Then
                   Dim dialog As New ConfigFileInterfaceADB()
                   dialog.ShowDialog()
               ElseIf interfaceName.Equals(HW_BTCLI) Then
                   ' The button cell's Tag holds the interface name stored when the grid was
                   ' filled. Any "_Button" suffix is removed before the name is handed to the
                   ' dialog.
                   Dim dialog As New ConfigFileInterface(CType(DataGridView_1Interface.Rows(e.RowIndex).Cells("Configure"), DataGridViewButtonCell).Tag.ToString.Replace(sButtonSuffix, ""))
                   dialog.ShowDialog()
               ElseIf interfaceName.Equals(HW_SSH) Then
                   Dim dialog As New ConfigureSSH_FileInterface()
                   dialog.ShowDialog()
               Else
                   Dim dialog As New ConfigFileInterface(CType(DataGridView_1Interface.Rows(e.RowIndex).Cells("Configure"), DataGridViewButtonCell).Tag.ToString.Replace(sButtonSuffix, ""))
                   dialog.ShowDialog()
               End If
           End If
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

#End Region

#Region "Table Fill and Row Selection Functions"

   ''' <summary>
   ''' Rebuilds the interface grid from the tree. The selection handler stays disabled throughout,
   ''' so rows added here trigger no saving or cascading.
   ''' </summary>
   Private Sub fillDataGridView1FromInterfaceList(ByVal inInterfaceList() As cInterface)
       DataGridView_1Interface_Initialized = False
       DataGridView_1Interface.Rows.Clear()
       For i As Integer = 0 To inInterfaceList.Length - 1
           ' The Skip Command and Manual interfaces are never listed in the grid.
           If Not (inInterfaceList(i).sName.Equals(HW_SkipCommand) Or inInterfaceList(i).sName.Equals(HW_Manual)) Then
               ' Rows.Add returns the index of the new row, which the button-cell setup below
               ' relies on.
               Dim index As Integer = DataGridView_1Interface.Rows.Add(inInterfaceList(i).sName)
               ' Only these six interface types get an Edit button in the configuration column.
               ' Every other row keeps that column's default cell.
               If inInterfaceList(i).sName.Equals(HW_BTCLI) Or inInterfaceList(i).sName.Equals(HW_ADB) Or _
                     inInterfaceList(i).sName.Equals(HW_CSRUSB) Or inInterfaceList(i).sName.Equals(HW_CSRSPI) Or _
                     inInterfaceList(i).sName.Equals(HW_CSRuEnergy) Or inInterfaceList(i).sName.Equals(HW_SSH) Then

                   Dim cellView As New DataGridViewButtonCell()
                   cellView.Value = "Edit"
                   cellView.ToolTipText = "Configuration"
                   cellView.Tag = DataGridView_1Interface.Rows(index).Cells(DataGridView_1Interface_Index_Name).Value
                   DataGridView_1Interface.Rows(index).Cells(DataGridView_1Interface_Index_Config) = cellView
               End If

           End If
       Next
       ' Makes the first row current. An interface list whose entries are all filtered out leaves
       ' no row 0, and then this line throws.
       Me.DataGridView_1Interface.CurrentCell = Me.DataGridView_1Interface.Rows(DataGridView_1Interface_Index_Name).Cells(DataGridView_1Interface_Index_Name)
       DataGridView_1Interface_Initialized = True
   End Sub

   ''' <summary>
   ''' Rebuilds the command grid, one row per command, with a status icon: 0 gives the empty icon, 1
   ''' green, and 2 red. Any other status leaves the status cell at its default value.
   ''' </summary>
   Private Sub fillDataGridView2FromCommandList(ByVal inCommandList() As cCommand)
       DataGridView_2Command_Initialized = False
       Me.DataGridView_2Command.Rows.Clear()

       Dim iRow As Integer
       For Each command As cCommand In inCommandList
           iRow = DataGridView_2Command.Rows.Add(command.sName)
           Select Case command.iStatus
               Case 0
                   DataGridView_2Command.Rows(iRow).Cells(DataGridView_2Command_Index_Status).Value = My.Resources.Button_Empty
               Case 1
                   DataGridView_2Command.Rows(iRow).Cells(DataGridView_2Command_Index_Status).Value = My.Resources.Button_Green
               Case 2
                   DataGridView_2Command.Rows(iRow).Cells(DataGridView_2Command_Index_Status).Value = My.Resources.Button_Red
           End Select
       Next
       Me.DataGridView_2Command.CurrentCell = Me.DataGridView_2Command.Rows(DataGridView_2Command_Index_Name).Cells(DataGridView_2Command_Index_Name)
       DataGridView_2Command_Initialized = True
   End Sub

   ''' <summary>
   ''' Rebuilds the step grid, numbering the rows from 1 (row index 0 shows 1). The Send and Receive
   ''' icons turn green when the matching text is non-empty.
   ''' </summary>
   Private Sub fillDataGridView3FromStepList(ByVal inStepList As ArrayList)
       DataGridView_3Step_Initialized = False
       Me.DataGridView_3Step.Rows.Clear()
       Dim iRow As Integer
       For Each Step1 As cStep In inStepList
           iRow = Me.DataGridView_3Step.Rows.Add()
           Me.DataGridView_3Step.Rows(iRow).Cells(DataGridView_3Step_Index_Step).Value = iRow + 1
           If Step1.sSend.Length > 0 Then
               Me.DataGridView_3Step.Rows(iRow).Cells(DataGridView_3Step_Index_Send).Value = My.Resources.Button_Green
           Else
               Me.DataGridView_3Step.Rows(iRow).Cells(DataGridView_3Step_Index_Send).Value = My.Resources.Empty
           End If
           If Step1.sReceive.Length > 0 Then
               Me.DataGridView_3Step.Rows(iRow).Cells(DataGridView_3Step_Index_Receive).Value = My.Resources.Button_Green
           Else
               Me.DataGridView_3Step.Rows(iRow).Cells(DataGridView_3Step_Index_Receive).Value = My.Resources.Empty
           End If
       Next
       Me.DataGridView_3Step.CurrentCell = Me.DataGridView_3Step.Rows(DataGridView_3Step_Index_Step).Cells(DataGridView_3Step_Index_Step)
       DataGridView_3Step_Initialized = True
   End Sub

   ''' <summary>
   ''' Sets only the icons, by position. The grid must already hold at least as many rows as the
   ''' list has steps.
   ''' </summary>
   Private Sub updateDataGridView3FromStepList(ByVal inStepList As ArrayList)
       For iRow As Integer = 0 To inStepList.Count - 1
           If CType(inStepList.Item(iRow), cStep).sSend.Length > 0 Then
               Me.DataGridView_3Step.Rows(iRow).Cells(DataGridView_3Step_Index_Send).Value = My.Resources.Button_Green
           Else
               Me.DataGridView_3Step.Rows(iRow).Cells(DataGridView_3Step_Index_Send).Value = My.Resources.Empty
           End If
           If CType(inStepList.Item(iRow), cStep).sReceive.Length > 0 Then
               Me.DataGridView_3Step.Rows(iRow).Cells(DataGridView_3Step_Index_Receive).Value = My.Resources.Button_Green
           Else
               Me.DataGridView_3Step.Rows(iRow).Cells(DataGridView_3Step_Index_Receive).Value = My.Resources.Empty
           End If
       Next
   End Sub

   ''' <summary>
   ''' Replaces any out-of-range index with 0 rather than the nearest valid row. For example, 7 on a
   ''' five-row grid becomes 0. On an empty grid, RowCount - 1 is -1, so every index becomes 0.
   ''' </summary>
   Private Sub indexCheckedAgainstTableRange(ByRef index As Integer, ByVal tableNumber As eTableNumber)
       Try
           Select Case tableNumber
               Case eTableNumber.Table1
                   If index < 0 Or index > Me.DataGridView_1Interface.RowCount - 1 Then
                       index = 0
                   End If
               Case eTableNumber.Table2
                   If index < 0 Or index > Me.DataGridView_2Command.RowCount - 1 Then
                       index = 0
                   End If
               Case eTableNumber.Table3
                   If index < 0 Or index > Me.DataGridView_3Step.RowCount - 1 Then
                       index = 0
                   End If
               Case Else
                   index = 0
           End Select
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

#End Region

#Region "Table and Form Buttons Message"

   ''' <summary>
   ''' Appends a step to the current command, rebuilds the step grid and reselects the row position
   ''' that was current. The handler reached through selectCheckTableRow saves pending text box
   ''' edits into the step at that same position.
   ''' </summary>
   Private Sub Button_Row_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Row_Add.Click
       Try
           Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).addStep()
           fillDataGridView3FromStepList(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList)
           selectCheckTableRow(iStepTableIndex, eTableNumber.Table3)
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   ''' <summary>
   ''' Clamps the step position first, so a position left at -1 removes step 0 instead of throwing.
   ''' </summary>
   Private Sub Button_Row_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Row_Delete.Click
       Try
           indexCheckedAgainstTableRange(iStepTableIndex, eTableNumber.Table3)
           Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList.RemoveAt(iStepTableIndex)
           ' The grid still shows the count from before the removal, so 1 here means the list is
           ' now empty. A fresh step is added so the command always keeps at least one step.
           If DataGridView_3Step.RowCount = 1 Then
               Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).addStep()
           End If
           fillDataGridView3FromStepList(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList)
           ' Setting this stops the reselect below from writing the removed step's text into
           ' whichever step now sits at that position.
           bCommandSaved = True
           ' If the last row was removed, iStepTableIndex is now past the end and is clamped to 0.
           selectCheckTableRow(iStepTableIndex, eTableNumber.Table3)
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   ''' <summary>
   ''' Runs every step of one command in order, selecting each step's row first so its text is
   ''' shown. The command icon is reset to empty before the run and set from the combined verdict
   ''' afterwards.
   ''' </summary>
   Private Sub performCommand(ByVal iInterface As Integer, ByVal iCommand As Integer)
       DataGridView_2Command.Rows(iCommand).Cells(DataGridView_2Command_Index_Status).Value = My.Resources.Button_Empty

       Dim stepVerdict As SimpleVerdict = SimpleVerdict.EMPTY
       Dim commandVerdict As SimpleVerdict = SimpleVerdict.EMPTY

       selectCheckTableRow(iCommand, eTableNumber.Table2)
       For i As Integer = 0 To Tree_Interface.tree.interfaceList(iInterface).commandList(iCommand).stepList.Count - 1
           selectCheckTableRow(i, eTableNumber.Table3)
           stepVerdict = performCommandStep(iInterface, iCommand, i)
           ' The command verdict follows the step verdicts until one step fails, and after that it
           ' stays FAIL. For example, PASS, FAIL, PASS gives FAIL. A command with no steps stays
           ' EMPTY and keeps the empty icon.
           If commandVerdict = SimpleVerdict.EMPTY Or commandVerdict = SimpleVerdict.PASS Then
               commandVerdict = stepVerdict
           End If
       Next
       If commandVerdict = SimpleVerdict.PASS Then
           DataGridView_2Command.Rows(iCommand).Cells(DataGridView_2Command_Index_Status).Value = My.Resources.Button_Green
       ElseIf commandVerdict = SimpleVerdict.FAIL Then
           DataGridView_2Command.Rows(iCommand).Cells(DataGridView_2Command_Index_Status).Value = My.Resources.Button_Red
       End If
   End Sub


   ''' <summary>
   ''' Builds a cOutCommands from the selected grids and the stored step, sends it, logs the send,
   ''' expected and received values, and records pass or fail in the command's iStatus and in
   ''' iStepStatus. Send errors are caught here and turned into a FAIL verdict, so they never
   ''' propagate to performCommand.
   ''' </summary>
   Private Function performCommandStep(ByVal iInterface As Integer, ByVal iCommand As Integer, ByVal iStep As Integer) As SimpleVerdict
       Dim outCommand As New cOutCommands()
       Dim stepVerdict As SimpleVerdict = SimpleVerdict.EMPTY
       ' The command name is taken from the grid cell and converted with
       ' convertToUnreadableCommandName. The log line below converts it back with
       ' convertToReadableCommandName.
       outCommand.sCommandName = convertToUnreadableCommandName(CStr(DataGridView_2Command.Rows(iCommand).Cells(DataGridView_2Command_Index_Name).Value))

       ' Step numbers in the log are one-based, matching the Step column.
       Log2TextBox(Date.Now.ToString("HH:mm:ss") & " - " & "Running " & tree.selectTree_Interface(iInterface).sName & " " & convertToReadableCommandName(outCommand.sCommandName) & ": " & (iStep + 1).ToString)
       If outCommand.sCommandName.Equals(ute.gs_CommandName_LE_TestEnd) Then
           outCommand.eCommandType = COMMAND_TYPE.QUERYRESULTAPPENDED
       Else
           outCommand.eCommandType = COMMAND_TYPE.QUERY
       End If
       outCommand.sCommandInHexStr = tree.selectTree_Interface(iInterface).selectInterfaceCommand(iCommand).selectInterfaceCommandStep(iStep).sSend
       outCommand.sCommandResponseInHex = tree.selectTree_Interface(iInterface).selectInterfaceCommand(iCommand).selectInterfaceCommandStep(iStep).sReceive
       ' These suffixes are appended to the copy held in outCommand. The step text stored in the
       ' tree stays unchanged.
       If outCommand.sCommandName.Equals(ute.gs_CommandName_LE_TxTest) Then
           outCommand.sCommandInHexStr &= "002500" 'test type - tx test, test frequency - 37, test length 00
       ElseIf outCommand.sCommandName.Equals(ute.gs_CommandName_LE_RxTest) Then
           outCommand.sCommandInHexStr &= "00" 'test frequency - 0
       ElseIf outCommand.sCommandName.Equals(ute.gs_CommandName_LE_TxTest_2M) Then
           outCommand.sCommandInHexStr &= "00250002" 'test type - tx test, test frequency - 37, test length 00, 2M
       ElseIf outCommand.sCommandName.Equals(ute.gs_CommandName_LE_RxTest_2M) Then
           outCommand.sCommandInHexStr &= "000200" 'test frequency - 0
       End If
       ' Starting from this value gives the Received log line and the packet count a value even
       ' when the send does not change the result.
       outCommand.sResultStringInHex = "0x0000" 'Set default result.
       outCommand.eControlHardware = convertHardwareInterfaceFriendlyName_to_Enum(CStr(DataGridView_1Interface.Rows(iInterface).Cells(DataGridView_1Interface_Index_Name).Value))
       If outCommand.eControlHardware = CONTROL_HARDWARE.HW_TwoWire Then
       End If
       Dim result As String = "Success"

       Try
           Try
               ' The step's raw Send and Receive text is passed again alongside the built command.
               sendAEOutCommand(outCommand, New cOutParameterSet(), False, _
                                tree.selectTree_Interface(iInterface).selectInterfaceCommand(iCommand).selectInterfaceCommandStep(iStep).sSend, _
                                tree.selectTree_Interface(iInterface).selectInterfaceCommand(iCommand).selectInterfaceCommandStep(iStep).sReceive)
               Log2TextBox("Send: " & outCommand.sCommandInHexStr)
               Log2TextBox("Expected: " & outCommand.sCommandResponseInHex)
               Log2TextBox("Received: " & CommandLineInterface.sDebugModeLastReceived & outCommand.sResultStringInHex.Replace("-", "").Replace("0x", ""))
               If outCommand.eCommandType = COMMAND_TYPE.QUERYRESULTAPPENDED Then
                   ' Convert.ToInt32 with base 16 accepts the 0x prefix, so a result of "0x001A"
                   ' logs 26 packets.
                   Log2TextBox("  Packets: " & (Convert.ToInt32(outCommand.sResultStringInHex.Replace("-", ""), 16)))
               End If
               ' iStatus is held per command. The first step sets it; a later step that passes
               ' keeps an earlier step's failure, as the grid icon set in performCommand does.
               If iStep = 0 OrElse tree.interfaceList(iInterface).commandList(iCommand).iStatus <> 2 Then tree.interfaceList(iInterface).commandList(iCommand).iStatus = 1
               iStepStatus = 1
               stepVerdict = SimpleVerdict.PASS
           Catch ex As GenericException
               Log2TextBox(ex.ToString)
               ' Rethrown as OUTException with the <STEP> placeholder replaced by the one-based
               ' step number, so the outer handler logs the message and marks the step failed.
               Throw New OUTException(ex.Message.Replace("<STEP>", CStr(iStep + 1)))
           End Try
       Catch ex As OUTException
           Log2TextBox(ex.Message)
           result = "Error"
           ' A failure sets the command's status to 2 whatever earlier steps produced.
           tree.interfaceList(iInterface).commandList(iCommand).iStatus = 2
           iStepStatus = 2
           stepVerdict = SimpleVerdict.FAIL
       Catch ex As Exception
           Log2TextBox(ex.ToString)
           result = "Error"
           tree.interfaceList(iInterface).commandList(iCommand).iStatus = 2
           iStepStatus = 2
           stepVerdict = SimpleVerdict.FAIL
       End Try
       Log2TextBox(vbNewLine & convertToReadableCommandName(outCommand.sCommandName) & ": Completed. Result: " & result & vbNewLine)
       ' Places the caret at the end of the log and scrolls to it, so the newest lines stay
       ' visible.
       Me.TextBox_Log.Select(Me.TextBox_Log.Text.Length - 1, 0)
       Me.TextBox_Log.ScrollToCaret()
       ' Saves any text box edits made during the run and refreshes the step icons.
       saveCommandToTree()
       Return stepVerdict
   End Function

   ''' <summary>
   ''' Saves pending edits, then runs the commands in rows 0 to 4 once each. Each of rows 5 to 8 is
   ''' then run and followed by a run of row 9. With fewer than ten command rows, the first missing
   ''' row throws, and the exception is logged after the earlier commands have run.
   ''' </summary>
   Private Sub Button_Form_TestAllCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Form_TestCommand.Click
       Dim iCtr As Integer
       Try
           'Add command to tree.
           saveCommandToTree()

           For iCtr = 0 To 4
               performCommand(DataGridView_1Interface.SelectedRows(0).Index, DataGridView_2Command.Rows(iCtr).Index)
           Next
           For iCtr = 5 To 8
               performCommand(DataGridView_1Interface.SelectedRows(0).Index, DataGridView_2Command.Rows(iCtr).Index)
               performCommand(DataGridView_1Interface.SelectedRows(0).Index, DataGridView_2Command.Rows(9).Index)
           Next

       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   ''' <summary>
   ''' Writes pending edits into the tree before saving the tree to file. If either step throws, the
   ''' exception is logged and the form stays open.
   ''' </summary>
   Private Sub Button_Form_SaveExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Form_SaveExit.Click
       Try
           saveCommandToTree()
           saveInterfaceTreeToFile()
           Me.Close()
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   Private Sub Button_Form_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Form_Cancel.Click
       Try
           'Load interface tree from file dismissing any changes made.
           loadInterfaceTreeFromFile()
           Me.Close()
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   ''' <summary>
   ''' Keeps the Send icon in line with whether the box holds text, and clears bCommandSaved so the
   ''' next saveCommandToTree stores the edit.
   ''' </summary>
   Private Sub TextBox_Send_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Send.TextChanged
       Try
           If TextBox_Send.Text.Length = 0 Then
               If Not CType(DataGridView_3Step.Rows(iStepTableIndex).Cells(DataGridView_3Step_Index_Send).Value, Bitmap).Equals(My.Resources.Button_Empty) Then
                   DataGridView_3Step.Rows(iStepTableIndex).Cells(DataGridView_3Step_Index_Send).Value = My.Resources.Empty
               End If
           Else
               If Not CType(DataGridView_3Step.Rows(iStepTableIndex).Cells(DataGridView_3Step_Index_Send).Value, Bitmap).Equals(My.Resources.Button_Green) Then
                   DataGridView_3Step.Rows(iStepTableIndex).Cells(DataGridView_3Step_Index_Send).Value = My.Resources.Button_Green
               End If
           End If
           bCommandSaved = False
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   ''' <summary>
   ''' Does for the Receive box what the Send handler does for the Send box.
   ''' </summary>
   Private Sub TextBox_Receive_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Receive.TextChanged
       Try
           If TextBox_Receive.Text.Length = 0 Then
               If Not CType(DataGridView_3Step.Rows(iStepTableIndex).Cells(DataGridView_3Step_Index_Receive).Value, Bitmap).Equals(My.Resources.Button_Empty) Then
                   DataGridView_3Step.Rows(iStepTableIndex).Cells(DataGridView_3Step_Index_Receive).Value = My.Resources.Empty
               End If
           Else
               If Not CType(DataGridView_3Step.Rows(iStepTableIndex).Cells(DataGridView_3Step_Index_Receive).Value, Bitmap).Equals(My.Resources.Button_Green) Then
                   DataGridView_3Step.Rows(iStepTableIndex).Cells(DataGridView_3Step_Index_Receive).Value = My.Resources.Button_Green
               End If
           End If
           bCommandSaved = False
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

#End Region

#Region "Command Fields Buttons"

   ''' <summary>
   ''' The token is always appended at the end of the text, not at the caret. Focus then moves to
   ''' the box with the caret after the token. Appending raises TextChanged, which marks the step
   ''' unsaved.
   ''' </summary>
   Private Sub Button_InsertFreq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_InsertFreq.Click
       Try
           Me.TextBox_Send.Text &= "<F,H>"
           Me.TextBox_Send.Focus()
           Me.TextBox_Send.Select(Me.TextBox_Send.Text.Length, 0)
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   Private Sub Button_InsertLength_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_InsertLength.Click
       Try
           Me.TextBox_Send.Text &= "<L,H>"
           Me.TextBox_Send.Focus()
           Me.TextBox_Send.Select(Me.TextBox_Send.Text.Length, 0)
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   Private Sub Button_InsertPayload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_InsertPayload.Click
       Try
           Me.TextBox_Send.Text &= "<P,H>"
           Me.TextBox_Send.Focus()
           Me.TextBox_Send.Select(Me.TextBox_Send.Text.Length, 0)
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   Private Sub Button_InsertResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_InsertResult.Click
       Try
           ' The result token depends on the selected interface: ADB gets the variant with L, and
           ' every other interface gets the one with B.
           Select Case CStr(DataGridView_1Interface.Rows(DataGridView_1Interface.SelectedRows(0).Index).Cells(DataGridView_1Interface_Index_Name).Value)

               Case HW_BTCLI
                   Me.TextBox_Receive.Text &= "<RESULT,H,B,#>"
               Case HW_ADB
                   Me.TextBox_Receive.Text &= "<RESULT,H,L,#>"
               Case Else
                   Me.TextBox_Receive.Text &= "<RESULT,H,B,#>"
           End Select
           Me.TextBox_Receive.Focus()
           Me.TextBox_Receive.Select(Me.TextBox_Receive.Text.Length, 0)
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   Private Sub Button_InsertWait_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_InsertWait.Click
       Try
           ' Replaces all of the Send text instead of appending, and clears the Receive text.
           TextBox_Send.Text = "<WAIT,#>"
           TextBox_Receive.Text = ""
           Me.TextBox_Send.Focus()
           Me.TextBox_Send.Select(Me.TextBox_Send.Text.Length, 0)
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

#End Region

#Region "Datagridview Selection Change Event Handler"

   ''' <summary>
   ''' On a new interface row, this saves pending edits under the old indices, records the new
   ''' interface, enables the row add and delete buttons except for the USB and Serial - HCI
   ''' interfaces, refills the command grid and reselects the previous command position.
   ''' </summary>
   Private Sub DataGridView_1Interface_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView_1Interface.SelectionChanged
       Try
           If DataGridView_1Interface_Initialized Then
               Dim iInterface As Integer
               saveCommandToTree()
               iInterface = DataGridView_1Interface.CurrentRow.Index
               iInterfaceTableIndex = iInterface

               sInterfaceString = DataGridView_1Interface.Rows(iInterface).Cells(DataGridView_1Interface_Index_Name).Value.ToString

               If Not (DataGridView_1Interface.SelectedRows(0).Cells(DataGridView_1Interface_Index_Name).Value.ToString.Equals(HW_USB) Or _
                       DataGridView_1Interface.SelectedRows(0).Cells(DataGridView_1Interface_Index_Name).Value.ToString.Equals(HW_RS232)) Then
                   Me.Button_Row_Add.Enabled = True
                   Me.Button_Row_Delete.Enabled = True
               Else
                   Me.Button_Row_Add.Enabled = False
                   Me.Button_Row_Delete.Enabled = False
               End If
               ' The command list is looked up by interface name through
               ' selectTree_InterfaceIndex, not by the grid row index.
               fillDataGridView2FromCommandList(Tree_Interface.tree.interfaceList(Tree_Interface.tree.selectTree_InterfaceIndex(sInterfaceString)).commandList)
               selectCheckTableRow(iCommandTableIndex, eTableNumber.Table2)
           End If
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   ''' <summary>
   ''' On a new command row, this saves pending edits, records the command, finds it by name in the
   ''' current interface, moves the Test button next to its status cell, and refills the step grid
   ''' at the previous step position.
   ''' </summary>
   Private Sub DataGridView_2Command_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView_2Command.SelectionChanged
       Try
           If DataGridView_2Command_Initialized Then
               Dim iInterfaceIndex As Integer
               Dim commandInterface As cInterface
               Dim command As cCommand
               saveCommandToTree()
               iCommandTableIndex = DataGridView_2Command.CurrentRow.Index
               sCommandString = DataGridView_2Command.Rows(iCommandTableIndex).Cells(DataGridView_2Command_Index_Name).Value.ToString
               iInterfaceIndex = Tree_Interface.tree.selectTree_InterfaceIndex(sInterfaceString)
               commandInterface = Tree_Interface.tree.interfaceList(iInterfaceIndex)
               command = commandInterface.selectInterfaceCommand(sCommandString)
               Dim cellRectangle As Rectangle = DataGridView_2Command.GetCellDisplayRectangle(DataGridView_2Command_Index_Status, DataGridView_2Command.SelectedRows(0).Index, True)
               ' GetCellDisplayRectangle returns an empty rectangle for a cell that is not
               ' displayed, so the button is moved only when the cell is on screen. It is placed
               ' 50 pixels to the left of the cell.
               If cellRectangle.X <> 0 And cellRectangle.Y <> 0 Then
                   Me.Button_Test.Location = New Point(cellRectangle.X - 50, cellRectangle.Y)
               End If
               Me.Button_Test.Visible = True

               fillDataGridView3FromStepList(command.stepList)
               selectCheckTableRow(iStepTableIndex, eTableNumber.Table3)
           End If
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

   ''' <summary>
   ''' saveCommandToTree runs before iStepTableIndex changes, so pending edits go to the step being
   ''' left and not the one just selected.
   ''' </summary>
   Private Sub DataGridView_3Step_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView_3Step.SelectionChanged
       Try
           If DataGridView_3Step_Initialized Then
               Dim iStep As Integer
               saveCommandToTree()
               iStep = DataGridView_3Step.CurrentRow.Index
               iStepTableIndex = iStep
               sStepString = (iStep + 1).ToString()
               ' The step status shown comes from the whole command's status, since status is kept
               ' per command.
               iStepStatus = tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).iStatus


               Update_Label_InterfaceCommand()
               ' Setting the text raises the TextChanged handlers, which refresh the icons and
               ' clear bCommandSaved.
               Update_txtBox_Send(CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sSend)
               Update_txtBox_Receive(CType(Tree_Interface.tree.interfaceList(iInterfaceTableIndex).commandList(iCommandTableIndex).stepList(iStepTableIndex), cStep).sReceive)

               ' From the first step selection onward, saveCommandToTree is allowed to write.
               ' Clearing bCommandSaved lets the next save store the loaded text back, normalised.
               bFormInitialized = True
               bCommandSaved = False
           End If
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub

#End Region

#Region "Textbox Log"

   ''' <summary>
   ''' Clears the log box.
   ''' </summary>
   Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
       Me.TextBox_Log.Text = ""
   End Sub

#End Region

#Region "Reset to Default"
   ''' <summary>
   ''' Rebuilds the tree in memory and refills every grid from it, reselecting the previous
   ''' interface position. Errors appear in a message box here instead of the log.
   ''' </summary>
   Private Sub Button_ResetDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ResetDefault.Click
       Try
           buildInterfaceTreeNew()
           fillDataGridView1FromInterfaceList(Tree_Interface.tree.interfaceList)

           ' Keeps the text boxes, which still hold the old step's text, from being written into
           ' the rebuilt tree during the reselect.
           bCommandSaved = True
           selectCheckTableRow(iInterfaceTableIndex, eTableNumber.Table1)
       Catch ex As Exception
           MessageBox.Show(ex.ToString, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
       End Try

   End Sub

   ''' <summary>
   ''' Any text other than the two known names maps to 0, the same as "HCI". For example, "2-Wire"
   ''' gives 1, and an unknown name gives 0.
   ''' </summary>
   Private Function convertProtocolToInt(ByVal input As String) As Integer
       Select Case input
           Case "HCI"
               Return 0
           Case "2-Wire"
               Return 1
           Case Else
               Return 0
       End Select
   End Function

   ''' <summary>
   ''' The inverse of convertProtocolToInt, with every unknown number mapped to "HCI". Round trips
   ''' therefore hold only for 0 and 1; for example, 5 gives "HCI", which maps back to 0.
   ''' </summary>
   Private Function convertIntToProtocol(ByVal input As Integer) As String
       Select Case input
           Case 0
               Return "HCI"
           Case 1
               Return "2-Wire"
           Case Else
               Return "HCI"
       End Select
   End Function
#End Region

#Region "Test Button"
   ''' <summary>
   ''' Saves pending edits, then runs every step of the selected command on the selected interface.
   ''' </summary>
   Private Sub Button_Test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Test.Click
       Try
           'Add command to tree.
           saveCommandToTree()

           performCommand(DataGridView_1Interface.SelectedRows(0).Index, DataGridView_2Command.SelectedRows(0).Index)
       Catch ex As OUTException
           Log2TextBox(ex.Message())
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub
#End Region

#Region "Menu Items"
   ''' <summary>
   ''' Loads a tree from a chosen XML file and then reinitialises the dialog, selecting the
   ''' interface whose name sits in the current interface cell. Edits not yet saved to file are
   ''' replaced by the loaded tree.
   ''' </summary>
   Private Sub ImportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportToolStripMenuItem.Click
       Try
           Dim ofd As New OpenFileDialog()
           ofd.InitialDirectory = gsTreeFolderPath
           ofd.FileName = gsOutCode & gsOutSample
           ofd.RestoreDirectory = True
           ofd.Filter = "xml files (*.xml)|*.xml"
           If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
               Tree_Interface.loadInterfaceTreeFromFile(ofd.FileName)
               Initialize_SetOUTCommands(CStr(DataGridView_1Interface.CurrentCell.Value))
           End If
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try

   End Sub

   ''' <summary>
   ''' Writes pending text box edits into the tree first, so the exported file includes them.
   ''' </summary>
   Private Sub ExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click
       Try
           saveCommandToTree()
           Dim dialog As New SaveFileDialog()
           dialog.InitialDirectory = gsTreeFolderPath
           dialog.FileName = gsOutCode & gsOutSample
           dialog.RestoreDirectory = True
           dialog.Filter = "xml files (*.xml)|*.xml"
           If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
               Tree_Interface.saveInterfaceTreeToFile(dialog.FileName)
           End If
       Catch ex As Exception
           Log2TextBox(ex.ToString)
       End Try
   End Sub
#End Region

#Region "Log2TextBox"
   ''' <summary>
   ''' Appends one line to the log. Any exception raised while doing so is swallowed, so the catch
   ''' blocks that call this cannot throw from it.
   ''' </summary>
   Private Sub Log2TextBox(ByVal Txt As String)
       Try
           Me.TextBox_Log.Text = TextBox_Log.Text & Txt & vbNewLine
       Catch ex As Exception
       End Try
   End Sub
#End Region

End Class
