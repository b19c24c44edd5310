Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' Dialog that edits the program path and arguments of a command line tool, stored as XML.
''' </summary>
Public Class ConfigFileInterface


    'private string values that define our command line info
    Private sConfigFile As String = ""


    Public Sub New(ByVal interfaceType As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = interfaceType + " - Launch Configuration"

        ' Only "BTCLI" and "ADB" set a config path. Any other type leaves it empty, so loading reports the
        ' file as not found.
        Select Case interfaceType
            Case "BTCLI"
                sConfigFile = gsBtcliConfigPath
            Case "ADB"
                sConfigFile = gsAdbConfigPath

        End Select

        loadInterface()

    End Sub

    '********************************************************************************
    '* Load any settings that were stored in the config file
    '********************************************************************************
    Private Sub loadInterface()

        Dim tempCmmdInter As CommandInterface
        Dim serializer As XmlSerializer = New XmlSerializer(GetType(CommandInterface))

        If (File.Exists(sConfigFile) = True) Then
            Using myFileStream1 As New FileStream(sConfigFile, FileMode.Open, FileAccess.Read, FileShare.Delete)
                ' DTDs are refused and no external resources are resolved while reading.
                tempCmmdInter = serializer.Deserialize(XmlReader.Create(myFileStream1, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}))
            End Using

        Else
            MessageBox.Show("Config File not found: " & sConfigFile & ". Please set the input values.", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Empty fields let the user fill in values that are then saved as a new file.
            tempCmmdInter = New CommandInterface("", "", 5)
        End If

        TextBox_1Software.Text = tempCmmdInter.FileName
        TextBox_2Parameters.Text = tempCmmdInter.Arguments

    End Sub

    Private Sub Button_Browse_Click(sender As System.Object, e As System.EventArgs) Handles Button_Browse.Click
        Using openFileDialog1 As New OpenFileDialog()
            'set the filter and other parameters
            openFileDialog1.InitialDirectory = TextBox_1Software.Text
            openFileDialog1.Filter = "*.exe (*.exe)|*.exe"
            openFileDialog1.Title = "Select Command Line Interface Program"
            ' Restores the working directory after the dialog closes, so relative paths used
            ' elsewhere still resolve.
            openFileDialog1.RestoreDirectory = True

            'show dialog and get input, if user didn't cancel
            If openFileDialog1.ShowDialog() = DialogResult.OK Then
                'store value in textbox1
                TextBox_1Software.Text = openFileDialog1.FileName

            End If

        End Using
    End Sub

    Private Sub Button_Save_Click(sender As System.Object, e As System.EventArgs) Handles Button_Save.Click
        Dim tempCmmdInter As New CommandInterface()
        tempCmmdInter.FileName = TextBox_1Software.Text()
        tempCmmdInter.Arguments = TextBox_2Parameters.Text()

        Dim serializer As XmlSerializer = New XmlSerializer(GetType(CommandInterface))

        ' OpenOrCreate does not truncate, so the old file is deleted first. Otherwise a shorter
        ' XML would leave old bytes after the new end. Delete failures are ignored.
        Try
            ' Delete the file if it exists.
            If (File.Exists(sConfigFile)) Then
                ' Note that no lock is put on the
                ' file and the possibility exists
                ' that another process could do
                ' something with it between
                ' the calls to Exists and Delete.
                File.Delete(sConfigFile)
            End If
        Catch Excep As Exception
        End Try

        Dim myFileStream1 As New FileStream(sConfigFile, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Delete)
        serializer.Serialize(myFileStream1, tempCmmdInter)
        myFileStream1.Close()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without writing, so the file on disk is unchanged.
    ''' </summary>
    Private Sub Button_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Button_Cancel.Click


        Me.Close()
    End Sub
End Class
