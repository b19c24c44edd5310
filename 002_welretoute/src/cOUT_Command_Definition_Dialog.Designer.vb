<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class cOUT_Command_Definition_Dialog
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(cOUT_Command_Definition_Dialog))
        Me.DataGridView_1Interface = New System.Windows.Forms.DataGridView()
        Me.InterfaceColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Configure = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button_Row_Delete = New System.Windows.Forms.Button()
        Me.DataGridView_2Command = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CommandStatus = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Button_Test = New System.Windows.Forms.Button()
        Me.DataGridView_3Step = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Send = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Receive = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Button_Row_Add = New System.Windows.Forms.Button()
        Me.Button_Form_Cancel = New System.Windows.Forms.Button()
        Me.Button_Form_SaveExit = New System.Windows.Forms.Button()
        Me.Button_Form_TestCommand = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox_Send = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button_InsertWait = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button_InsertResult = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button_InsertFreq = New System.Windows.Forms.Button()
        Me.Button_InsertLength = New System.Windows.Forms.Button()
        Me.Button_InsertPayload = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBox_Receive = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox_Log = New System.Windows.Forms.TextBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label_Interface = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label_Command = New System.Windows.Forms.Label()
        Me.Button_ResetDefault = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label_Step = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridView_1Interface, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView_2Command, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DataGridView_2Command.SuspendLayout()
        CType(Me.DataGridView_3Step, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView_1Interface
        '
        Me.DataGridView_1Interface.AllowUserToAddRows = False
        Me.DataGridView_1Interface.AllowUserToDeleteRows = False
        Me.DataGridView_1Interface.AllowUserToResizeColumns = False
        Me.DataGridView_1Interface.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.LightSkyBlue
        Me.DataGridView_1Interface.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView_1Interface.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridView_1Interface.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView_1Interface.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_1Interface.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.InterfaceColumn, Me.Configure})
        Me.DataGridView_1Interface.Location = New System.Drawing.Point(6, 46)
        Me.DataGridView_1Interface.MultiSelect = False
        Me.DataGridView_1Interface.Name = "DataGridView_1Interface"
        Me.DataGridView_1Interface.ReadOnly = True
        Me.DataGridView_1Interface.RowHeadersVisible = False
        Me.DataGridView_1Interface.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView_1Interface.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataGridView_1Interface.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView_1Interface.Size = New System.Drawing.Size(174, 259)
        Me.DataGridView_1Interface.TabIndex = 26
        '
        'InterfaceColumn
        '
        Me.InterfaceColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.InterfaceColumn.HeaderText = "Interface"
        Me.InterfaceColumn.Name = "InterfaceColumn"
        Me.InterfaceColumn.ReadOnly = True
        Me.InterfaceColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.InterfaceColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Configure
        '
        Me.Configure.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(20, 0, 20, 0)
        Me.Configure.DefaultCellStyle = DataGridViewCellStyle2
        Me.Configure.FillWeight = 20.0!
        Me.Configure.HeaderText = "Configure"
        Me.Configure.Name = "Configure"
        Me.Configure.ReadOnly = True
        Me.Configure.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Configure.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Configure.Width = 60
        '
        'Button_Row_Delete
        '
        Me.Button_Row_Delete.Location = New System.Drawing.Point(190, 97)
        Me.Button_Row_Delete.Name = "Button_Row_Delete"
        Me.Button_Row_Delete.Size = New System.Drawing.Size(46, 23)
        Me.Button_Row_Delete.TabIndex = 4
        Me.Button_Row_Delete.Text = "Delete"
        Me.Button_Row_Delete.UseVisualStyleBackColor = True
        '
        'DataGridView_2Command
        '
        Me.DataGridView_2Command.AllowUserToAddRows = False
        Me.DataGridView_2Command.AllowUserToDeleteRows = False
        Me.DataGridView_2Command.AllowUserToResizeColumns = False
        Me.DataGridView_2Command.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.LightSkyBlue
        Me.DataGridView_2Command.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView_2Command.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridView_2Command.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView_2Command.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_2Command.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn21, Me.CommandStatus})
        Me.DataGridView_2Command.Controls.Add(Me.Button_Test)
        Me.DataGridView_2Command.Location = New System.Drawing.Point(5, 45)
        Me.DataGridView_2Command.MultiSelect = False
        Me.DataGridView_2Command.Name = "DataGridView_2Command"
        Me.DataGridView_2Command.ReadOnly = True
        Me.DataGridView_2Command.RowHeadersVisible = False
        Me.DataGridView_2Command.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView_2Command.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataGridView_2Command.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView_2Command.Size = New System.Drawing.Size(283, 241)
        Me.DataGridView_2Command.TabIndex = 27
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn21.HeaderText = "Command Sequence"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CommandStatus
        '
        Me.CommandStatus.HeaderText = "Status"
        Me.CommandStatus.Name = "CommandStatus"
        Me.CommandStatus.ReadOnly = True
        Me.CommandStatus.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'Button_Test
        '
        Me.Button_Test.Location = New System.Drawing.Point(133, 21)
        Me.Button_Test.Name = "Button_Test"
        Me.Button_Test.Size = New System.Drawing.Size(45, 19)
        Me.Button_Test.TabIndex = 29
        Me.Button_Test.Text = "Test"
        Me.Button_Test.UseVisualStyleBackColor = True
        Me.Button_Test.Visible = False
        '
        'DataGridView_3Step
        '
        Me.DataGridView_3Step.AllowUserToAddRows = False
        Me.DataGridView_3Step.AllowUserToResizeColumns = False
        Me.DataGridView_3Step.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.LightSkyBlue
        Me.DataGridView_3Step.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView_3Step.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridView_3Step.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView_3Step.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_3Step.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn22, Me.Send, Me.Receive})
        Me.DataGridView_3Step.Location = New System.Drawing.Point(9, 46)
        Me.DataGridView_3Step.MultiSelect = False
        Me.DataGridView_3Step.Name = "DataGridView_3Step"
        Me.DataGridView_3Step.RowHeadersVisible = False
        Me.DataGridView_3Step.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView_3Step.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView_3Step.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView_3Step.Size = New System.Drawing.Size(178, 185)
        Me.DataGridView_3Step.TabIndex = 2
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.DataGridViewTextBoxColumn22.HeaderText = "Step"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.Width = 54
        '
        'Send
        '
        Me.Send.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.NullValue = "Empty"
        Me.Send.DefaultCellStyle = DataGridViewCellStyle5
        Me.Send.HeaderText = "Send"
        Me.Send.Name = "Send"
        Me.Send.ReadOnly = True
        Me.Send.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'Receive
        '
        Me.Receive.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.NullValue = "Empty"
        Me.Receive.DefaultCellStyle = DataGridViewCellStyle6
        Me.Receive.HeaderText = "Receive"
        Me.Receive.Name = "Receive"
        Me.Receive.ReadOnly = True
        Me.Receive.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'Button_Row_Add
        '
        Me.Button_Row_Add.Location = New System.Drawing.Point(190, 68)
        Me.Button_Row_Add.Name = "Button_Row_Add"
        Me.Button_Row_Add.Size = New System.Drawing.Size(46, 23)
        Me.Button_Row_Add.TabIndex = 3
        Me.Button_Row_Add.Text = "Add"
        Me.Button_Row_Add.UseVisualStyleBackColor = True
        '
        'Button_Form_Cancel
        '
        Me.Button_Form_Cancel.Location = New System.Drawing.Point(697, 579)
        Me.Button_Form_Cancel.Name = "Button_Form_Cancel"
        Me.Button_Form_Cancel.Size = New System.Drawing.Size(131, 31)
        Me.Button_Form_Cancel.TabIndex = 25
        Me.Button_Form_Cancel.Text = "Cancel"
        Me.Button_Form_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Form_SaveExit
        '
        Me.Button_Form_SaveExit.Location = New System.Drawing.Point(197, 579)
        Me.Button_Form_SaveExit.Name = "Button_Form_SaveExit"
        Me.Button_Form_SaveExit.Size = New System.Drawing.Size(131, 31)
        Me.Button_Form_SaveExit.TabIndex = 24
        Me.Button_Form_SaveExit.Text = "Save && Close"
        Me.Button_Form_SaveExit.UseVisualStyleBackColor = True
        '
        'Button_Form_TestCommand
        '
        Me.Button_Form_TestCommand.AutoSize = True
        Me.Button_Form_TestCommand.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Button_Form_TestCommand.Location = New System.Drawing.Point(353, 338)
        Me.Button_Form_TestCommand.Name = "Button_Form_TestCommand"
        Me.Button_Form_TestCommand.Size = New System.Drawing.Size(117, 25)
        Me.Button_Form_TestCommand.TabIndex = 23
        Me.Button_Form_TestCommand.Text = "Test All Commands"
        Me.Button_Form_TestCommand.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox_Send)
        Me.GroupBox1.Location = New System.Drawing.Point(757, 63)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(283, 53)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Send Command"
        '
        'TextBox_Send
        '
        Me.TextBox_Send.AcceptsReturn = True
        Me.TextBox_Send.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox_Send.Location = New System.Drawing.Point(3, 17)
        Me.TextBox_Send.Multiline = True
        Me.TextBox_Send.Name = "TextBox_Send"
        Me.TextBox_Send.Size = New System.Drawing.Size(277, 33)
        Me.TextBox_Send.TabIndex = 5
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.Button_InsertWait)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Button_InsertResult)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Button_InsertFreq)
        Me.GroupBox4.Controls.Add(Me.Button_InsertLength)
        Me.GroupBox4.Controls.Add(Me.Button_InsertPayload)
        Me.GroupBox4.Location = New System.Drawing.Point(757, 228)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(280, 88)
        Me.GroupBox4.TabIndex = 22
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Command Fields"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(141, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Wait:"
        '
        'Button_InsertWait
        '
        Me.Button_InsertWait.Location = New System.Drawing.Point(184, 13)
        Me.Button_InsertWait.Name = "Button_InsertWait"
        Me.Button_InsertWait.Size = New System.Drawing.Size(90, 20)
        Me.Button_InsertWait.TabIndex = 36
        Me.Button_InsertWait.Text = "<WAIT,#>"
        Me.Button_InsertWait.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(141, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Result:"
        '
        'Button_InsertResult
        '
        Me.Button_InsertResult.Location = New System.Drawing.Point(184, 37)
        Me.Button_InsertResult.Name = "Button_InsertResult"
        Me.Button_InsertResult.Size = New System.Drawing.Size(90, 20)
        Me.Button_InsertResult.TabIndex = 31
        Me.Button_InsertResult.Text = "<RESULT,#>"
        Me.Button_InsertResult.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Payload:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Frequency:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "Length:"
        '
        'Button_InsertFreq
        '
        Me.Button_InsertFreq.Location = New System.Drawing.Point(66, 13)
        Me.Button_InsertFreq.Name = "Button_InsertFreq"
        Me.Button_InsertFreq.Size = New System.Drawing.Size(69, 20)
        Me.Button_InsertFreq.TabIndex = 28
        Me.Button_InsertFreq.TabStop = False
        Me.Button_InsertFreq.Text = "<F,H | D>"
        Me.Button_InsertFreq.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button_InsertFreq.UseVisualStyleBackColor = True
        '
        'Button_InsertLength
        '
        Me.Button_InsertLength.Location = New System.Drawing.Point(66, 37)
        Me.Button_InsertLength.Name = "Button_InsertLength"
        Me.Button_InsertLength.Size = New System.Drawing.Size(69, 20)
        Me.Button_InsertLength.TabIndex = 29
        Me.Button_InsertLength.Text = "<L,H | D>"
        Me.Button_InsertLength.UseVisualStyleBackColor = True
        '
        'Button_InsertPayload
        '
        Me.Button_InsertPayload.Location = New System.Drawing.Point(66, 63)
        Me.Button_InsertPayload.Name = "Button_InsertPayload"
        Me.Button_InsertPayload.Size = New System.Drawing.Size(69, 20)
        Me.Button_InsertPayload.TabIndex = 30
        Me.Button_InsertPayload.Text = "<P,H | D>"
        Me.Button_InsertPayload.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBox_Receive)
        Me.GroupBox2.Location = New System.Drawing.Point(757, 122)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(283, 67)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Receive"
        '
        'TextBox_Receive
        '
        Me.TextBox_Receive.AcceptsReturn = True
        Me.TextBox_Receive.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox_Receive.Location = New System.Drawing.Point(3, 17)
        Me.TextBox_Receive.Multiline = True
        Me.TextBox_Receive.Name = "TextBox_Receive"
        Me.TextBox_Receive.Size = New System.Drawing.Size(277, 47)
        Me.TextBox_Receive.TabIndex = 5
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.TextBox_Log)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 361)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(1028, 212)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Log"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 6.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(37, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(53, 17)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Clear"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox_Log
        '
        Me.TextBox_Log.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox_Log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox_Log.Location = New System.Drawing.Point(3, 17)
        Me.TextBox_Log.Multiline = True
        Me.TextBox_Log.Name = "TextBox_Log"
        Me.TextBox_Log.ReadOnly = True
        Me.TextBox_Log.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_Log.Size = New System.Drawing.Size(1022, 192)
        Me.TextBox_Log.TabIndex = 5
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label_Interface)
        Me.GroupBox5.Controls.Add(Me.DataGridView_1Interface)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 27)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(186, 271)
        Me.GroupBox5.TabIndex = 28
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Interface"
        '
        'Label_Interface
        '
        Me.Label_Interface.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Interface.Location = New System.Drawing.Point(6, 12)
        Me.Label_Interface.Name = "Label_Interface"
        Me.Label_Interface.Size = New System.Drawing.Size(149, 26)
        Me.Label_Interface.TabIndex = 27
        Me.Label_Interface.Text = "Label6"
        Me.Label_Interface.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label_Command)
        Me.GroupBox6.Controls.Add(Me.DataGridView_2Command)
        Me.GroupBox6.Location = New System.Drawing.Point(204, 40)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(295, 292)
        Me.GroupBox6.TabIndex = 29
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Command Sequence"
        '
        'Label_Command
        '
        Me.Label_Command.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Command.Location = New System.Drawing.Point(9, 12)
        Me.Label_Command.Name = "Label_Command"
        Me.Label_Command.Size = New System.Drawing.Size(283, 26)
        Me.Label_Command.TabIndex = 28
        Me.Label_Command.Text = "Label1"
        Me.Label_Command.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button_ResetDefault
        '
        Me.Button_ResetDefault.Location = New System.Drawing.Point(447, 579)
        Me.Button_ResetDefault.Name = "Button_ResetDefault"
        Me.Button_ResetDefault.Size = New System.Drawing.Size(131, 31)
        Me.Button_ResetDefault.TabIndex = 30
        Me.Button_ResetDefault.Text = "Reset to Default"
        Me.Button_ResetDefault.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label_Step)
        Me.GroupBox7.Controls.Add(Me.DataGridView_3Step)
        Me.GroupBox7.Controls.Add(Me.Button_Row_Add)
        Me.GroupBox7.Controls.Add(Me.Button_Row_Delete)
        Me.GroupBox7.Location = New System.Drawing.Point(503, 51)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(242, 281)
        Me.GroupBox7.TabIndex = 31
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Step"
        '
        'Label_Step
        '
        Me.Label_Step.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Step.Location = New System.Drawing.Point(9, 12)
        Me.Label_Step.Name = "Label_Step"
        Me.Label_Step.Size = New System.Drawing.Size(227, 26)
        Me.Label_Step.TabIndex = 29
        Me.Label_Step.Text = "Label7"
        Me.Label_Step.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1042, 24)
        Me.MenuStrip1.TabIndex = 34
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportToolStripMenuItem, Me.ExportToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.ImportToolStripMenuItem.Text = "Import.."
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.ExportToolStripMenuItem.Text = "Export.."
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Port"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        DataGridViewCellStyle7.Padding = New System.Windows.Forms.Padding(20, 0, 20, 0)
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn2.FillWeight = 20.0!
        Me.DataGridViewTextBoxColumn2.HeaderText = "comId"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.ToolTipText = "Use the menu above to edit these fields."
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.HeaderText = "comrate"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.ToolTipText = "Use the menu above to edit these fields."
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn4.HeaderText = "comDataBit"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn5.HeaderText = "comStopBit"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn6.HeaderText = "comParity"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.ToolTipText = "Use the menu above to edit these fields."
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "comRtsEnable"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn7.ToolTipText = "Use the menu above to edit these fields."
        Me.DataGridViewTextBoxColumn7.Width = 97
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "timeOut"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Width = 112
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn9.HeaderText = "Port"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "comId"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn10.Width = 144
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "comrate"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn11.Width = 106
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "comDataBit"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn12.Width = 103
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn13.HeaderText = "comStopBit"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "comParity"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "comRtsEnable"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "timeOut"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "comStopBit"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "comParity"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "comRtsEnable"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "timeOut"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'cOUT_Command_Definition_Dialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1042, 620)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.Button_ResetDefault)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Button_Form_TestCommand)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Button_Form_Cancel)
        Me.Controls.Add(Me.Button_Form_SaveExit)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "cOUT_Command_Definition_Dialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Command Definitions"
        CType(Me.DataGridView_1Interface, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView_2Command, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DataGridView_2Command.ResumeLayout(False)
        CType(Me.DataGridView_3Step, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridView_1Interface As System.Windows.Forms.DataGridView
    Friend WithEvents Button_Row_Delete As System.Windows.Forms.Button
    Friend WithEvents DataGridView_2Command As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView_3Step As System.Windows.Forms.DataGridView
    Friend WithEvents Button_Row_Add As System.Windows.Forms.Button
    Friend WithEvents Button_Form_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Form_SaveExit As System.Windows.Forms.Button
    Friend WithEvents Button_Form_TestCommand As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_Send As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_Receive As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_Log As System.Windows.Forms.TextBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Button_InsertFreq As System.Windows.Forms.Button
    Friend WithEvents Button_InsertLength As System.Windows.Forms.Button
    Friend WithEvents Button_InsertPayload As System.Windows.Forms.Button
    Friend WithEvents Button_InsertResult As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label_Interface As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label_Command As System.Windows.Forms.Label
    Friend WithEvents Button_ResetDefault As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label_Step As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Send As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Receive As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_Test As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CommandStatus As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_InsertWait As System.Windows.Forms.Button
    Friend WithEvents InterfaceColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Configure As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
