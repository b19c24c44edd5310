<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigureCSRuEnergy_FileInterface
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigureCSRuEnergy_FileInterface))
		Me.TextBox_uEnergy_CSKey = New System.Windows.Forms.TextBox()
		Me.Button4 = New System.Windows.Forms.Button()
		Me.Button_uEnergy_Test = New System.Windows.Forms.Button()
		Me.Button_uenergy_Upload = New System.Windows.Forms.Button()
		Me.Button_uEnergy_Query = New System.Windows.Forms.Button()
		Me.TextBox_uEnergy_FirmwareFile = New System.Windows.Forms.TextBox()
		Me.ComboBox_uEnergy_Transport = New System.Windows.Forms.ComboBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.ComboBox_csCache = New System.Windows.Forms.ComboBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'TextBox_uEnergy_CSKey
		'
		Me.TextBox_uEnergy_CSKey.Location = New System.Drawing.Point(164, 73)
		Me.TextBox_uEnergy_CSKey.Name = "TextBox_uEnergy_CSKey"
		Me.TextBox_uEnergy_CSKey.Size = New System.Drawing.Size(179, 20)
		Me.TextBox_uEnergy_CSKey.TabIndex = 8
		Me.TextBox_uEnergy_CSKey.Text = "Select a .xml cs key file"
		'
		'Button4
		'
		Me.Button4.Location = New System.Drawing.Point(335, 139)
		Me.Button4.Name = "Button4"
		Me.Button4.Size = New System.Drawing.Size(75, 23)
		Me.Button4.TabIndex = 7
		Me.Button4.Text = "Save && Exit"
		Me.Button4.UseVisualStyleBackColor = True
		'
		'Button_uEnergy_Test
		'
		Me.Button_uEnergy_Test.Location = New System.Drawing.Point(254, 139)
		Me.Button_uEnergy_Test.Name = "Button_uEnergy_Test"
		Me.Button_uEnergy_Test.Size = New System.Drawing.Size(75, 23)
		Me.Button_uEnergy_Test.TabIndex = 6
		Me.Button_uEnergy_Test.Text = "Test"
		Me.Button_uEnergy_Test.UseVisualStyleBackColor = True
		'
		'Button_uenergy_Upload
		'
		Me.Button_uenergy_Upload.Location = New System.Drawing.Point(173, 139)
		Me.Button_uenergy_Upload.Name = "Button_uenergy_Upload"
		Me.Button_uenergy_Upload.Size = New System.Drawing.Size(75, 23)
		Me.Button_uenergy_Upload.TabIndex = 5
		Me.Button_uenergy_Upload.Text = "Upload Firmware"
		Me.Button_uenergy_Upload.UseVisualStyleBackColor = True
		'
		'Button_uEnergy_Query
		'
		Me.Button_uEnergy_Query.Location = New System.Drawing.Point(92, 140)
		Me.Button_uEnergy_Query.Name = "Button_uEnergy_Query"
		Me.Button_uEnergy_Query.Size = New System.Drawing.Size(75, 23)
		Me.Button_uEnergy_Query.TabIndex = 4
		Me.Button_uEnergy_Query.Text = "Query"
		Me.Button_uEnergy_Query.UseVisualStyleBackColor = True
		'
		'TextBox_uEnergy_FirmwareFile
		'
		Me.TextBox_uEnergy_FirmwareFile.Location = New System.Drawing.Point(164, 99)
		Me.TextBox_uEnergy_FirmwareFile.Name = "TextBox_uEnergy_FirmwareFile"
		Me.TextBox_uEnergy_FirmwareFile.Size = New System.Drawing.Size(179, 20)
		Me.TextBox_uEnergy_FirmwareFile.TabIndex = 3
		Me.TextBox_uEnergy_FirmwareFile.Text = "Select .xbv firmware file"
		'
		'ComboBox_uEnergy_Transport
		'
		Me.ComboBox_uEnergy_Transport.FormattingEnabled = True
		Me.ComboBox_uEnergy_Transport.Location = New System.Drawing.Point(164, 46)
		Me.ComboBox_uEnergy_Transport.Name = "ComboBox_uEnergy_Transport"
		Me.ComboBox_uEnergy_Transport.Size = New System.Drawing.Size(179, 21)
		Me.ComboBox_uEnergy_Transport.TabIndex = 1
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(89, 13)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(318, 13)
		Me.Label4.TabIndex = 0
		Me.Label4.Text = "Query for the connected uEnergy device. Upload the firmware file."
		'
		'ComboBox_csCache
		'
		Me.ComboBox_csCache.FormattingEnabled = True
		Me.ComboBox_csCache.Items.AddRange(New Object() {"0", "1"})
		Me.ComboBox_csCache.Location = New System.Drawing.Point(409, 99)
		Me.ComboBox_csCache.Name = "ComboBox_csCache"
		Me.ComboBox_csCache.Size = New System.Drawing.Size(37, 21)
		Me.ComboBox_csCache.TabIndex = 9
		Me.ComboBox_csCache.Text = "1"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(350, 102)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(53, 13)
		Me.Label1.TabIndex = 10
		Me.Label1.Text = "CsCache:"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(106, 49)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(52, 13)
		Me.Label2.TabIndex = 11
		Me.Label2.Text = "Interface:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(94, 76)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(64, 13)
		Me.Label3.TabIndex = 12
		Me.Label3.Text = "CS Key File:"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(87, 102)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(71, 13)
		Me.Label5.TabIndex = 13
		Me.Label5.Text = "Firmware File:"
		'
		'ConfigureCSRuEnergy_FileInterface
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(495, 180)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.ComboBox_csCache)
		Me.Controls.Add(Me.TextBox_uEnergy_CSKey)
		Me.Controls.Add(Me.Button4)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Button_uEnergy_Test)
		Me.Controls.Add(Me.ComboBox_uEnergy_Transport)
		Me.Controls.Add(Me.Button_uenergy_Upload)
		Me.Controls.Add(Me.Button_uEnergy_Query)
		Me.Controls.Add(Me.TextBox_uEnergy_FirmwareFile)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ConfigureCSRuEnergy_FileInterface"
		Me.Text = "CSR uEnergy Configuration"
		Me.ResumeLayout(False)
		Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox_uEnergy_FirmwareFile As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox_uEnergy_Transport As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button_uEnergy_Test As System.Windows.Forms.Button
    Friend WithEvents Button_uenergy_Upload As System.Windows.Forms.Button
    Friend WithEvents Button_uEnergy_Query As System.Windows.Forms.Button
    Friend WithEvents TextBox_uEnergy_CSKey As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox_csCache As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
