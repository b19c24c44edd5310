' Runs HCI test commands over SSH. SSH_Shell loads and saves the connection settings as XML,
' normalizes the IP address and asks HW_SSH to reuse or open one shared SshClient. SendHCICommand
' looks up the command's step list in the interface tree and passes each step to
' SendSingleHCICommandStep. That method fills placeholders into the step's send text, sleeps
' instead of sending for a "<WAIT,n>" step, runs the text as a remote command and checks the
' output by command type. HW_SSH keeps the session and the configuration used to open it in shared
' fields. SSH_Config is the serialized settings record.
Imports System.Text.RegularExpressions

Public Class SSH_Shell
    ''' <summary>
    ''' Prefix for the error messages built in this class.
    ''' </summary>
    Public Shared interface_name As String = "SSH"
    ''' <summary>
    ''' Shared between waitTimerCheckAndWait, which creates a fresh one-shot timer for each wait
    ''' step, and waitOnTimer, which polls it.
    ''' </summary>
    Private Shared waitTimer As Timers.Timer
    Private Shared waitTimerElapsed As Boolean = False

    Public Shared Function Initialize() As Boolean
        Dim configuration As SSH_Config = SSH_LoadConfiguration()

        If Not configuration.IPAddress.Equals(SSH_CheckValues(configuration.IPAddress)) Then
            configuration.IPAddress = SSH_CheckValues(configuration.IPAddress)
            SSH_SaveConfiguration(configuration.IPAddress, configuration.Username, configuration.Password, configuration.hidePassword)
        End If

        ' Check if previous configuration already exists and use that instead if possible
        If HW_SSH.SSH_ConnectedAlready(configuration) Then
            Return True
        End If

        Return HW_SSH.SSHCommand_Connect(configuration)
    End Function

    ''' <summary>
    ''' Forces a new session even when the open one matches these settings.
    ''' HW_SSH.SSHCommand_Connect itself also closes any session that does not match.
    ''' </summary>
    Public Shared Function SSHCommand_Connect(ByVal configuration As SSH_Config) As Boolean
        ' Close previous sessions
        If HW_SSH.SSH_ConnectedAlready(configuration) Then
            Uninitialize()
        End If

        Return HW_SSH.SSHCommand_Connect(configuration)
    End Function

    Public Shared Sub Uninitialize()
        HW_SSH.Uninitialize()
    End Sub

    Public Shared Function SSH_LoadConfiguration() As SSH_Config
        Dim Serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(SSH_Config))
        Dim configuration As New SSH_Config
        Dim configFilePath As String = gsSSH_ConfigPath

        If System.IO.File.Exists(configFilePath) Then
            Dim file As New System.IO.FileStream(configFilePath, System.IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Delete)

            Try
                configuration = CType(Serializer.Deserialize(file), SSH_Config)
            Finally
                file.Close()
            End Try
        Else
            MessageBox.Show("Config File not found: " & configFilePath & ". Please set the input values.", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions), False)
        End If

        Return configuration
    End Function

    Public Shared Sub SSH_SaveConfiguration(ByVal IPAddress As String, ByVal Username As String, ByVal Password As String, ByVal hidden As Boolean)
        Dim configuration As SSH_Config = New SSH_Config(SSH_CheckValues(IPAddress), Username, Password, hidden)
        Dim configFilePath As String = gsSSH_ConfigPath
        Dim Serializer As New System.Xml.Serialization.XmlSerializer(GetType(SSH_Config))

        ' Delete Existing File
        Try
            If System.IO.File.Exists(configFilePath) Then
                System.IO.File.Delete(configFilePath)
            End If
        Catch ex As Exception
            MessageBox.Show("Error deleting the SSH configuration file. Please check that you have permission to edit this file: " & configFilePath, "Error Deleting File", MessageBoxButtons.OK)
        End Try

        ' Create and Write to File
        Dim file As New System.IO.FileStream(configFilePath, System.IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.Delete)
        Serializer.Serialize(file, configuration)
        file.Close()
    End Sub

    Public Shared Function SSH_CheckValues(ByVal IPAddress As String) As String
        ' The alternatives cover 250-255, 200-249, 100-199, 10-99 and 0-9 in turn, which is why
        ' "01" or "300" cannot match.
        Dim blockRange As String = "(25[0-5]|2[0-4][0-9]|1[0-9][0-9]|[1-9][0-9]|[0-9])"
        Dim IPPattern As String = "^" + blockRange + "\." + blockRange + "\." + blockRange + "\." + blockRange + "$"
        Dim regIPPattern As New System.Text.RegularExpressions.Regex(IPPattern)

        Dim m As Match = regIPPattern.Match(IPAddress)

        If m.Success Then
            Return m.Value
        End If

        Return "0.0.0.0"
    End Function

    ''' <summary>
    ''' The "g" format gives the enum member's name, which is mapped to the tree's interface name.
    ''' The command is then found in the tree by sCommandName. The steps run in list order and stop
    ''' at the first step that is not OK. An empty step list returns ERROR_UNKNOWN.
    ''' </summary>
    Public Shared Function SendHCICommand(ByRef rCommand As cOutCommands) As SEND_RESULT
        Dim rResult As SEND_RESULT = SEND_RESULT.ERROR_UNKNOWN
        Dim iStep As Integer = 0

        Dim sCommandOut As String = rCommand.sCommandInHexStr

        For Each Step_Object As cStep In Tree_Interface.tree.selectTree_Interface(convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(rCommand.eControlHardware.ToString("g"))).selectInterfaceCommand(rCommand.sCommandName).stepList
            iStep += 1
            rResult = SEND_RESULT.ERROR_UNKNOWN
            ' prepCommand overwrites sCommandInHexStr with each step's filled send text, so the
            ' original parameter string is restored first. Otherwise a later step would read its
            ' bytes from the previous step's text.
            rCommand.sCommandInHexStr = sCommandOut

            Try
                rResult = SendSingleHCICommandStep(rCommand, Step_Object.sSend, Step_Object.sReceive)
            Catch ex As GenericException
                Dim message As String = ex.Message

                ' iStep is 1-based, so a failure in the second step turns "<STEP>" into "2".
                message = message.Replace("<STEP>", iStep)

                Throw New OUTException(message)
            Catch ex As Exception
                Throw ex
            End Try

            ' A step returns a result other than OK only when its command type is none of those
            ' handled in SendSingleHCICommandStep's Select and it has an expected response. Every
            ' other failure is thrown.
            If (rResult <> SEND_RESULT.OK) Then
                Return rResult
            End If
        Next

        Return rResult
    End Function

    ''' <summary>
    ''' Runs one step in a fixed order. First the placeholders are filled and the expected response
    ''' is set. Then a wait marker is handled, the text is sent, and the output is checked. Every
    ''' failed check throws, so the return value is OK except for unhandled command types.
    ''' </summary>
    Public Shared Function SendSingleHCICommandStep(ByRef rCommand As cOutCommands, sendCommand As String, receiveCommand As String) As SEND_RESULT
        Dim rResult As SEND_RESULT = SEND_RESULT.ERROR_UNKNOWN
        Dim sReceivedData As String = ""

        Dim sLogMessage As String

        prepCommand(rCommand, sendCommand, receiveCommand)

        ' The wait check runs on the filled text. A step whose send text is a "<WAIT,n>" marker
        ' only sleeps: it returns OK without sending or checking a response.
        If waitTimerCheckAndWait(rCommand.sCommandInHexStr) Then
            rResult = SEND_RESULT.OK
            Return rResult
        End If

        ' A step with empty send text sends nothing, and the received data stays "". The last
        ' output is also kept in sDebugModeLastReceived.
        If sendCommand.Length > 0 Then
            sReceivedData = SSHCommand_ShellSend(rCommand.sCommandInHexStr)
            sDebugModeLastReceived = sReceivedData
        End If

        ' EXECUTION commands, and steps with no expected response, succeed whatever the output is.
        If (rCommand.eCommandType = COMMAND_TYPE.EXECUTION) Or (receiveCommand.Length = 0) Then
            rResult = SEND_RESULT.OK
            Return rResult
        End If

        Select Case rCommand.eCommandType
            Case COMMAND_TYPE.RESULTONLY
                ' This is a substring test, so an expected "OK" passes for output such as "status
                ' OK" followed by a newline. The expected text is the wiped version set by
                ' prepCommand.
                If (sReceivedData.Contains(rCommand.sCommandResponseInHex)) Then
                    rResult = SEND_RESULT.OK
                Else
                    sLogMessage = interface_name & ": Error: Failed to receive expected command response." & _
                        ControlChars.NewLine & "Command: " & rCommand.sCommandName & _
                        ControlChars.NewLine & "Command Type: " & rCommand.eCommandType.ToString & _
                        ControlChars.NewLine & "Sent: " & rCommand.sCommandInHexStr & _
                        ControlChars.NewLine & "Expected: " & rCommand.sCommandResponseInHex & _
                        ControlChars.NewLine & "Received: " & sReceivedData
                    Throw New OUTException(sLogMessage)
                End If
            ' The test is the same as for RESULTONLY; only the command name in the error message
            ' is converted to its readable form.
            Case COMMAND_TYPE.QUERY
                If (sReceivedData.Contains(rCommand.sCommandResponseInHex)) Then
                    rResult = SEND_RESULT.OK
                Else
                    sLogMessage = interface_name & ": Error: Failed to receive expected command response." & _
                        ControlChars.NewLine & "Command: " & convertToReadableCommandName(rCommand.sCommandName) & _
                        ControlChars.NewLine & "Command Type: " & rCommand.eCommandType.ToString & _
                        ControlChars.NewLine & "Sent: " & rCommand.sCommandInHexStr & _
                        ControlChars.NewLine & "Expected: " & rCommand.sCommandResponseInHex & _
                        ControlChars.NewLine & "Received: " & sReceivedData
                    Throw New OUTException(sLogMessage)
                End If
            Case COMMAND_TYPE.QUERYRESULTAPPENDED
                Dim sResult As String
                ' Only empty output is rejected here. The detailed check is left to
                ' checkFullCommandResponseAgainstTree, which gets the raw expected text because
                ' prepCommand skips the wipe for this type, and reads the output as little-endian.
                If sReceivedData.Length = 0 Then
                    sLogMessage = interface_name & ": Error: Failed to receive expected command response." & _
                        ControlChars.NewLine & "Command: " & convertToReadableCommandName(rCommand.sCommandName) & _
                        ControlChars.NewLine & "Command Type: " & rCommand.eCommandType.ToString & _
                        ControlChars.NewLine & "Sent: " & rCommand.sCommandInHexStr & _
                        ControlChars.NewLine & "Expected: " & rCommand.sCommandResponseInHex & _
                        ControlChars.NewLine & "Received: " & sReceivedData
                    Throw New OUTException(sLogMessage)
                Else
                    Try
                        sResult = checkFullCommandResponseAgainstTree(rCommand.sCommandResponseInHex, sReceivedData, CommandLineInterface.Endian.Little)
                        rResult = SEND_RESULT.OK
                        ' Every "0x" is removed, so a result of "0x1A 0x2B" is stored as "1A 2B".
                        If sResult.Contains("0x") Then
                            rCommand.sResultStringInHex = sResult.Replace("0x", "")
                        Else
                            rCommand.sResultStringInHex = sResult
                        End If
                    Catch ex As GenericException
                        Dim message As String = ex.Message

                        ' The placeholders are filled here and the message is rethrown as
                        ' GenericException, so SendHCICommand's catch can still fill "<STEP>".
                        message = message.Replace("<COMMANDNAME>", convertToReadableCommandName(rCommand.sCommandName))
                        message = message.Replace("<INTERFACE>", "SSH")
                        message = message.Replace("<SENT>", rCommand.sCommandInHexStr)

                        Throw New GenericException(message)
                    End Try
                End If
        End Select

        Return rResult
    End Function

    ''' <summary>
    ''' Returns True when the step was a wait (including a zero wait), and False when there is no
    ''' marker, so the caller sends normally. The markers are stripped and the rest must parse as an
    ''' integer. So "&lt;WAIT,5&gt;" gives 5, but "echo &lt;WAIT,5&gt;" leaves "echo 5" and throws
    ''' OUTException.
    ''' </summary>
    Private Shared Function waitTimerCheckAndWait(ByVal sendCommand As String) As Boolean
        Dim waitTimerValueString As String = ""
        Dim waitTimerValue As Integer

        If sendCommand.Contains("<WAIT,") And sendCommand.Contains(">") Then
            waitTimerElapsed = False
            waitTimerValueString = sendCommand.Replace("<WAIT,", "").Replace(">", "")

            If Integer.TryParse(waitTimerValueString, waitTimerValue) Then

                ' The value is whole seconds, e.g. "<WAIT,5>" gives a 5000 ms timer; "<WAIT,0>"
                ' does not wait. The timer rejects a negative interval.
                If waitTimerValue = 0 Then Return True
                waitTimer = New Timers.Timer(waitTimerValue * 1000)
                ' With AutoReset False the timer fires once and then turns Enabled to False, which
                ' is what ends the loop in waitOnTimer.
                waitTimer.AutoReset = False

                waitTimer.Start()

                Return waitOnTimer()
            Else
                Throw New OUTException(interface_name & ": Error: Failed to parse the Wait flag. Integer expected." & _
                                   ControlChars.NewLine & "Command: " & sendCommand & _
                                   ControlChars.NewLine & "Value: " & waitTimerValueString)
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Blocks the calling thread, checking once per second. A 5000 ms timer is therefore noticed at
    ''' a check after it fires, so the wait lasts about five to six seconds. The timer is disabled
    ''' and the flag set on exit, so the shared state reads as finished.
    ''' </summary>
    Private Shared Function waitOnTimer() As Boolean
        Do While Not waitTimerElapsed And waitTimer.Enabled
            System.Threading.Thread.Sleep(1000)
        Loop

        waitTimer.Enabled = False
        waitTimerElapsed = True

        Return True
    End Function

    ''' <summary>
    ''' Fills placeholders in a step's send text from the trailing bytes of the command's hex
    ''' parameter string. "&lt;X,H&gt;" and "&lt;X&gt;" insert the two hex digits as they are, and
    ''' "&lt;X,D&gt;" inserts their decimal value. Commands other than the four named cases, and
    ''' TxTest parameters shorter than six characters, leave the text unchanged. A non-hex byte
    ''' makes Convert.ToInt32 throw FormatException.
    ''' </summary>
    Private Shared Function ReplaceKnownCommandFlags(ByVal commandName As String, ByVal CommandWithParams As String, ByVal sendString As String) As String
        Dim LastByteInHexStr As String
        Dim MiddleByteInHexStr As String
        Dim FirstByteInHexStr As String
        Dim LastByteInDecStr As String
        Dim MiddleByteInDecStr As String
        Dim FirstByteInDecStr As String

        Select Case commandName
            Case gs_CommandName_LE_TxTest

                ' Pull out the three strings F, L, and P
                If CommandWithParams.Length >= 6 Then

                    If sendString.Contains("<F,H>") Or sendString.Contains("<L,H>") Or sendString.Contains("<P,H>") Or sendString.Contains("<F,D>") Or sendString.Contains("<L,D>") Or sendString.Contains("<P,D>") Or
                        sendString.Contains("<F>") Or sendString.Contains("<L>") Or sendString.Contains("<P>") Then
                        ' Get the values for the first, middle and last byte
                        FirstByteInHexStr = CommandWithParams.Substring(CommandWithParams.Length - 6, 2)
                        ' F, L and P are the third-last, second-last and last bytes. For
                        ' parameters ending "0A2500", the text "<F,D> <L,D> <P>" becomes "10 37
                        ' 00".
                        FirstByteInDecStr = Convert.ToInt32(FirstByteInHexStr, 16).ToString

                        MiddleByteInHexStr = CommandWithParams.Substring(CommandWithParams.Length - 4, 2)
                        MiddleByteInDecStr = Convert.ToInt32(MiddleByteInHexStr, 16).ToString

                        LastByteInHexStr = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
                        LastByteInDecStr = Convert.ToInt32(LastByteInHexStr, 16).ToString

                        ' Replace the values in the send string
                        sendString = sendString.Replace("<F,H>", FirstByteInHexStr).Replace("<L,H>", MiddleByteInHexStr).Replace("<P,H>", LastByteInHexStr)
                        sendString = sendString.Replace("<F>", FirstByteInHexStr).Replace("<L>", MiddleByteInHexStr).Replace("<P>", LastByteInHexStr)
                        sendString = sendString.Replace("<F,D>", FirstByteInDecStr).Replace("<L,D>", MiddleByteInDecStr).Replace("<P,D>", LastByteInDecStr)

                    Else
                        Return sendString
                    End If

                End If

            Case gs_CommandName_LE_RxTest

                ' Pull out F
                If sendString.Contains("<F,H>") Or sendString.Contains("<F,D>") Or sendString.Contains("<F>") Then
                    ' The receiver test has only F, which is the last byte. For parameters ending
                    ' "27", "<F,D>" becomes "39".
                    LastByteInHexStr = CommandWithParams.Substring(CommandWithParams.Length - 2, 2)
                    LastByteInDecStr = Convert.ToInt32(LastByteInHexStr, 16).ToString

                    sendString = sendString.Replace("<F,H>", LastByteInHexStr)
                    sendString = sendString.Replace("<F>", LastByteInHexStr)
                    sendString = sendString.Replace("<F,D>", LastByteInDecStr)
                    Return sendString
                End If

            ' The enhanced tests append PHY (receiver: PHY and modulation index) to the plain tests'
            ' parameters, as ADB reads them; <F>, <L> and <P> are filled as for the plain tests.
            Case gs_CommandName_LE_TxTest_2M
                ' Drops the last byte and reuses the TxTest mapping, so "0A250001" is filled as
                ' "0A2500". The length check leaves at least three bytes.
                If CommandWithParams.Length >= 8 Then Return ReplaceKnownCommandFlags(gs_CommandName_LE_TxTest, CommandWithParams.Remove(CommandWithParams.Length - 2), sendString)
            Case gs_CommandName_LE_RxTest_2M
                ' Drops the last two bytes and reuses the RxTest mapping, so "270100" is filled as
                ' "27".
                If CommandWithParams.Length >= 6 Then Return ReplaceKnownCommandFlags(gs_CommandName_LE_RxTest, CommandWithParams.Remove(CommandWithParams.Length - 4), sendString)
        End Select

        Return sendString
    End Function

    ''' <summary>
    ''' Replaces the command's parameter string with the filled send text, which is why
    ''' SendHCICommand restores it before each step. It also stores the expected response:
    ''' QUERYRESULTAPPENDED keeps it raw for the tree check, and every other type passes it through
    ''' wipeForQueryOnly.
    ''' </summary>
    Public Shared Sub prepCommand(ByRef rCommand As cOutCommands, sendCommand As String, receiveCommand As String)
        rCommand.sCommandInHexStr = ReplaceKnownCommandFlags(rCommand.sCommandName, rCommand.sCommandInHexStr, sendCommand)
        rCommand.sCommandResponseInHex = receiveCommand
        If rCommand.eCommandType <> COMMAND_TYPE.QUERYRESULTAPPENDED Then
            rCommand.sCommandResponseInHex = wipeForQueryOnly(receiveCommand)
        End If
    End Sub

    ''' <summary>
    ''' Does not reconnect. Without a live session it throws a plain Exception, which SendHCICommand
    ''' rethrows.
    ''' </summary>
    Friend Shared Function SSHCommand_ShellSend(ByVal sendString As String) As String
        If HW_SSH.SSH_IsConnected Then
            Return HW_SSH.SSHCommand_ShellSend(sendString)
        End If

        Throw New Exception("Error: No connection available.")
    End Function
End Class

''' <summary>
''' Holds the one shared SSH session and the settings it was opened with.
''' </summary>
Friend Class HW_SSH
    Private Shared sshConnection As Renci.SshNet.SshClient
    Private Shared currentSSHConfiguration As SSH_Config

    ''' <summary>
    ''' The settings are recorded before connecting, so after a failure they hold the attempted
    ''' values. SSH_ConnectedAlready still reports False because no session is live. The first
    ''' attempt offers password and keyboard-interactive authentication on port 22. Only if that
    ''' throws is the client's plain username and password constructor tried. If both fail, one
    ''' Exception carries both error texts.
    ''' </summary>
    Friend Shared Function SSHCommand_Connect(ByVal configuration As SSH_Config) As Boolean
        Dim passwordAuth As Renci.SshNet.PasswordAuthenticationMethod
        Dim keyboardAuth As Renci.SshNet.KeyboardInteractiveAuthenticationMethod
        Dim connectionInfo As Renci.SshNet.ConnectionInfo
        Dim errorsFound As Boolean = False
        Dim errorDetails As String = ""

        currentSSHConfiguration = configuration
        Uninitialize()    ' the session this one replaces

        Try
            passwordAuth = New Renci.SshNet.PasswordAuthenticationMethod(configuration.Username, configuration.Password)
            keyboardAuth = New Renci.SshNet.KeyboardInteractiveAuthenticationMethod(configuration.Username)
            connectionInfo = New Renci.SshNet.ConnectionInfo(configuration.IPAddress, 22, configuration.Username, passwordAuth, keyboardAuth)
            ' Answers every prompt whose request contains "Password:", in any letter case, with
            ' the stored password. Other prompts get no response. The handler is attached before
            ' Connect, which is when the prompts arrive.
            AddHandler keyboardAuth.AuthenticationPrompt, Sub(_sender, _e)
                                                              Dim prompt As Object

                                                              For Each prompt In _e.Prompts
                                                                  If Not prompt.Request.IndexOf("Password:", StringComparison.InvariantCultureIgnoreCase) = -1 Then
                                                                      prompt.Response = configuration.Password
                                                                  End If
                                                              Next
                                                          End Sub
            sshConnection = New Renci.SshNet.SshClient(connectionInfo)
            sshConnection.Connect()
        Catch ex As Exception
            errorDetails &= "Method 1 Error: " & ex.GetType.Name & ControlChars.NewLine & "Message: " & ex.Message & ControlChars.NewLine & ControlChars.NewLine
            errorsFound = True
        End Try

        Try
            ' Runs only when the first attempt threw.
            If errorsFound Then
                sshConnection = New Renci.SshNet.SshClient(configuration.IPAddress, configuration.Username, configuration.Password)
                sshConnection.Connect()
            End If
        Catch ex As Exception
            errorDetails &= "Method 2 Error: " & ex.GetType.Name & ControlChars.NewLine & "Message: " & ex.Message
            Throw New Exception(errorDetails)
        End Try

        Return sshConnection.IsConnected
    End Function

    Public Shared Function SSH_IsConnected() As Boolean
        If sshConnection Is Nothing OrElse Not sshConnection.IsConnected Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' True only for a live session opened with equal settings. Address, user and password are
    ''' compared, but not hidePassword.
    ''' </summary>
    Friend Shared Function SSH_ConnectedAlready(ByVal configuration As SSH_Config) As Boolean
        If Not SSH_IsConnected() OrElse currentSSHConfiguration Is Nothing OrElse Not currentSSHConfiguration.Equals(configuration) Then
            Return False
        End If

        Return True
    End Function

    Friend Shared Function SSHCommand_ShellSend(ByVal sendString As String) As String
        ' Each call runs one command on its own channel, so the working directory and variables do
        ' not carry over between sends. Only the command's standard output is returned.
        Using command As Renci.SshNet.SshCommand = sshConnection.RunCommand(sendString)
            Return command.Result
        End Using
    End Function

    ''' <summary>
    ''' Disconnects only a live session, but always clears the reference, so SSH_IsConnected reports
    ''' False afterwards.
    ''' </summary>
    Friend Shared Sub Uninitialize()
        If SSH_IsConnected() Then
            sshConnection.Disconnect()
        End If

        sshConnection = Nothing
    End Sub
End Class

''' <summary>
''' Its public fields are what XmlSerializer reads and writes, including the password.
''' </summary>
<Serializable()> Public Class SSH_Config
    Public IPAddress As String
    Public Username As String
    Public Password As String
    Public hidePassword As Boolean

    ''' <summary>
    ''' These defaults are also what SSH_LoadConfiguration returns when the file is missing.
    ''' </summary>
    Friend Sub New()
        IPAddress = "0.0.0.0"
        Username = ""
        Password = ""
        hidePassword = True
    End Sub

    Friend Sub New(ByVal IPAddress As String, ByVal Username As String, ByVal Password As String)
        Me.IPAddress = IPAddress
        Me.Username = Username
        Me.Password = Password
        Me.hidePassword = True
    End Sub

    Friend Sub New(ByVal IPAddress As String, ByVal Username As String, ByVal Password As String, ByVal hidePassword As Boolean)
        Me.IPAddress = IPAddress
        Me.Username = Username
        Me.Password = Password
        Me.hidePassword = hidePassword
    End Sub

    ''' <summary>
    ''' Requires the exact same type and compares strings case-sensitively. Any field that is
    ''' Nothing on this instance throws NullReferenceException, because "And" evaluates every
    ''' comparison.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing OrElse Not Me.GetType() Is obj.GetType Then
            Return False
        End If

        Dim _SSHConfigObject As SSH_Config = CType(obj, SSH_Config)

        Return IPAddress.Equals(_SSHConfigObject.IPAddress) And Username.Equals(_SSHConfigObject.Username) And Password.Equals(_SSHConfigObject.Password)
    End Function
End Class
