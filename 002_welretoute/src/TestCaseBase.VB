Imports System.IO
Imports C1.Win.C1Chart
Imports System.Reflection
Imports System.Threading
Imports WupiEngine

Public MustInherit Class TestCaseBase
    Implements ITestCase


#Region "Class-level declarations"

    Public Const LOAD_BT As Short = 1
    Public Const LOAD_SU As Short = 2
    Public Const LOAD_SA As Short = 4
    Public Const LOAD_SG As Short = 8
    Public Const LOAD_PM As Short = 16
    Public Const LOAD_SGH As Short = 32

    Public Const LOAD_ALL As Short = LOAD_BT + LOAD_SU + LOAD_SA + LOAD_SG + LOAD_PM + LOAD_SGH

    Public Shared m_LastInstruments() As Object = New Object() {Nothing}
    Public Shared m_LastBT As Object
    Public Shared m_LastSU As Object
    Private Shared m_LastBT_FileName As String() = {Nothing}
    Private Shared m_LastBT_ConnectionString As String() = {Nothing}

    Protected WithEvents m_BT As IBluetoothTester
    Protected m_numberOfTestSteps As Integer
    Protected m_testCaseName As String
    Protected m_testCaseFileName As String
    Protected m_testCaseVersion As String
    Protected m_testCaseDescription As String
    Protected m_testDefinition As cTestDefinition
    Private m_testCaseVerdict As bt_edr_base.Verdict
    Protected m_testCaseError As String
    Protected TestResultTable As New resultTable
    Protected m_instrumentConfiguration As cInstrumentConfiguration    ' The instrumentconfiguration
    Protected m_userInterface As IUserInterface



    Protected currentTestStepIndex As Integer = 0
    Protected previousTestStepIndex As Integer = 999

    Public Shared m_lastTX As Object
    Public Shared m_lastRX As Object
    Public Shared m_lastPkType As Object
    Public Shared m_lastLbMode As Object
    Public Shared m_lastPwLevel As Object
    Public Shared m_lastWhMode As Object
    Public Shared m_lastTxPwLevel As Object
    Public Shared m_lastRefMode As Object
    Public Shared m_lastBerLmt As Object
    Public Shared m_lastNumPk As Object

    Public Shared m_bSkipPkType As Boolean
    Public Shared m_bSkipTestMode As Boolean
    Public Shared m_bSkipLbMode As Boolean
    Public Shared m_bSkipPwLevel As Boolean
    Public Shared m_bSkipWhMode As Boolean
    Public Shared m_bSkipTxPwLevel As Boolean
    Public Shared m_bSkipRefMode As Boolean
    Public Shared m_bSkipBerLmt As Boolean
    Public Shared m_bSkipNumPk As Boolean

    Public Shared m_DurationSeconds As Integer

    Protected mi_USB_KEY_TYPE As Short               'Set this to USBKEY_BT or USBKEY_RF during class Init!

    Protected m_Repeat As Boolean = False

    Protected m_customParameterTypes As String()
    Protected NeededParameters As Parameter()
    Protected m_OutParameters As edr_out_parameters

#End Region ' Class-level declarations

#Region "Structors"
    Public Sub New()
        m_curState = eState.UNKNOWN
    End Sub
#End Region ' Structors

#Region "ITestCase Implementation..."

    Protected MustOverride Function DoTestStep(ByVal TestStepIndex As Integer) As Boolean

    Protected MustOverride Sub SetSkiperFlags()


#Region "ITestCase implementation, supporting members"

    Public MustOverride ReadOnly Property TestGroup() As eTestGroupType Implements ITestCase.TestGroup


#Region "Events..."

    ''' <summary>
    ''' This is raised when a change in state is detected.
    ''' </summary>
    Public Event StateChanged(ByVal NewState As eState) Implements ITestCase.StateChange


    ''' <summary>
    ''' This is raised to notify any listeners that the test case error status has been set.
    ''' </summary>
    Public Event ErrorOccurred(ByVal ErrorDescription As String) Implements ITestCase.ErrorOccurred

    ''' <summary>
    ''' An subclass can raise this event to notify it has a new entry to add to the log
    ''' </summary>
    ''' <param name="LogEntry"></param>
    ''' <remarks></remarks>
    Public Event ReportLogEntry(ByVal LogEntry As String) Implements ITestCase.ReportLogEntry

    ''' <summary>
    ''' An subclass can raise this event to notify it has a new detail log entry to add to the log
    ''' </summary>
    '''<param name="LogEntry"></param>
    ''' <remarks></remarks>
    Public Event DetailLogEntry(ByVal LogEntry As String) Implements ITestCase.DetailLogEntry

#End Region ' Members used to support the ITestCase Inteface

#Region "Methods used to support the ITestCase Inteface"


    Protected Sub RaiseError(ByVal ErrorDescription As String)
        RaiseEvent ErrorOccurred(ErrorDescription)
    End Sub

    Protected Sub AddDetailLogEntry(ByVal LogEntry As String)
        m_userInterface.AddToDetailedLog(LogEntry)
    End Sub

    Protected Sub AddReportLogEntry(ByVal LogEntry As String, ByVal IncludeInDetailedLog As Boolean, ByVal DisplayInRed As Boolean)
        If (DisplayInRed) Then
            m_userInterface.ChangeForeColor(Color.Red)
        ElseIf LogEntry.ToLower().IndexOf("warning:") >= 0 Then
            m_userInterface.ChangeForeColor(Color.Orange)
        ElseIf LogEntry.ToLower().IndexOf("error:") >= 0 Then
            m_userInterface.ChangeForeColor(Color.Red)
        ElseIf LogEntry.ToLower().IndexOf("pass") >= 0 Then
            m_userInterface.ChangeForeColor(Color.Black)
        ElseIf LogEntry.ToLower().IndexOf("fail") >= 0 Then
            m_userInterface.ChangeForeColor(Color.Red)
        Else
            m_userInterface.ChangeForeColor(Color.Black)
        End If

        m_userInterface.AddTextToLog(LogEntry)

        If (IncludeInDetailedLog) Then
            m_userInterface.AddToDetailedLog(LogEntry)
        End If


    End Sub

    Protected Sub AddReportLogEntry(ByVal LogEntry As String, ByVal IncludeInDetailedLog As Boolean)
        If LogEntry.ToLower().IndexOf("warning:") >= 0 Then
            m_userInterface.ChangeForeColor(Color.Orange)
        ElseIf LogEntry.ToLower().IndexOf("error:") >= 0 Then
            m_userInterface.ChangeForeColor(Color.Red)
        ElseIf LogEntry.ToLower().IndexOf("pass") >= 0 Then
            m_userInterface.ChangeForeColor(Color.Black)
        ElseIf LogEntry.ToLower().IndexOf("fail") >= 0 Then
            m_userInterface.ChangeForeColor(Color.Red)
        Else
            m_userInterface.ChangeForeColor(Color.Black)
        End If


        m_userInterface.AddTextToLog(LogEntry)


        If (IncludeInDetailedLog) Then
            m_userInterface.AddToDetailedLog(LogEntry)
        End If
    End Sub

    Public Sub ParametersFile_Generate()
        Try
            If File.Exists(Path.Combine(ute.gsOutputPath + "Parameters.txt")) Then
                File.Delete(Path.Combine(ute.gsOutputPath + "Parameters.txt"))
            End If
            Dim fs As FileStream
            fs = File.Create(Path.Combine(ute.gsOutputPath + "Parameters.txt"))
            fs.Close()
            Me.AddDetailLogEntry("Temp Parameters file generated: " & Path.Combine(ute.gsOutputPath + "Parameters.txt"))
        Catch Ex As Exception
            ' Write error.
            Me.AddDetailLogEntry("Error generating the temp Parameters file: " & Path.Combine(ute.gsOutputPath + "Parameters.txt"))
        End Try
    End Sub

    Public Sub ParametersFile_LogEntry(ByVal parameter As String, ByVal value As String)
        If Not File.Exists(Path.Combine(ute.gsOutputPath + "Parameters.txt")) Then
            ParametersFile_Generate()
        End If

        Try
            Dim writer As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Path.Combine(ute.gsOutputPath + "Parameters.txt"), True)
            writer.WriteLine(parameter + ": " + value)
            writer.Close()
        Catch Ex As Exception
            ' Write error.
            Me.AddDetailLogEntry("Error writing to the temp Parameters file: " & Path.Combine(ute.gsOutputPath + "Parameters.txt"))
        End Try
    End Sub

    Protected Sub SetReferenceFrequencyMode(ByVal mode As RefFreqMode)

        If (gsSetup = "D") Then
            If (mode = RefFreqMode.EXT) Then
                bt_edr_base.REFERENCE_FREQUENCY_MODE_BT = "EXT"
            Else
                bt_edr_base.REFERENCE_FREQUENCY_MODE_BT = "INT"
            End If
            Return
        End If

        bt_edr_base.REFERENCE_FREQUENCY_MODE_BT = "EXT"
        bt_edr_base.REFERENCE_FREQUENCY_MODE_SA = "EXT"
        bt_edr_base.REFERENCE_FREQUENCY_MODE_SG_L = "EXT"
        bt_edr_base.REFERENCE_FREQUENCY_MODE_SG_H = "EXT"

        If (mode = RefFreqMode.INT) Then
            bt_edr_base.REFERENCE_FREQUENCY_MODE_BT = "INT"
            bt_edr_base.REFERENCE_FREQUENCY_MODE_SA = "INT"
            bt_edr_base.REFERENCE_FREQUENCY_MODE_SG_L = "INT"
            bt_edr_base.REFERENCE_FREQUENCY_MODE_SG_H = "INT"
            Return
        End If

        If (mode = RefFreqMode.BT) Then
            bt_edr_base.REFERENCE_FREQUENCY_MODE_BT = "INT"
            Return
        End If

        If (mode = RefFreqMode.SA) Then
            bt_edr_base.REFERENCE_FREQUENCY_MODE_SA = "INT"
            Return
        End If

        If (mode = RefFreqMode.SG_L) Then
            bt_edr_base.REFERENCE_FREQUENCY_MODE_SG_L = "INT"
            Return
        End If

        If (mode = RefFreqMode.SG_H) Then
            bt_edr_base.REFERENCE_FREQUENCY_MODE_SG_H = "INT"
            Return
        End If

    End Sub


    Protected Sub SetPSVoltageAndMaxCurrent(ByRef PS As IPowerSupply, ByVal PSMaxCurrent As Double)
        Dim Out_Volt As Double = GetOUTDesiredVoltageLevel()
        Dim Ps_OutVoltage As Double = Out_Volt + gdPSDeltaCableLossVoltage

        Dim msg As String = "PS: ERROR: Desired OUT Voltage level (" & Ps_OutVoltage.ToString("0.0") & " V)" & _
        "is greater than the allowed maximum Voltage level(" & gdPSMaxVoltage & " V)."

        Dim msgHardware As String = "PS: ERROR: Desired OUT Voltage level (" & Ps_OutVoltage.ToString("0.0") & " V) " & _
            "exceeds the maximum Voltage level of the Power Supply(" & PS.MaxVoltage & " V)."


        If Ps_OutVoltage <= gdPSMaxVoltage Then
            If PS.MaxVoltage < Ps_OutVoltage Then
                Throw New InstrumentsException(msgHardware)
            End If

            PS.Voltage = Ps_OutVoltage
        Else
            Throw New InstrumentsException(msg)
        End If


        Dim setOutVoltage As Double = PS.Voltage


        If Math.Abs(setOutVoltage - (Out_Volt + gdPSDeltaCableLossVoltage)) < 0.2 Then
            Me.AddReportLogEntry("PS: OUT voltage is set to: " & setOutVoltage & " V", False)
        Else
            Me.AddReportLogEntry(vbNewLine & "PS: WARNING: OUT voltage is forced to: " & setOutVoltage & " V", False)
        End If


        PS.Current = PSMaxCurrent


        If (gsEmmiMode) Then
            Me.AddReportLogEntry("PS: OUT max. current is set to: " + CStr(gdPSPresentMaxCurrent) + " A", False)
        Else
            Me.AddReportLogEntry("PS: OUT max. current is set to: " + CStr(gdPSPresentMaxCurrent) + " A" + vbNewLine, False)
        End If
    End Sub

    ' Switch on the OUT and prepare it for testing (Classic or LE).
    ' Ask the user to do it if the commands are configured as manual.
    Public Function fnOUTTestPreparation(ByRef PS As IPowerSupply, ByRef OUTParameters As edr_out_parameters, ByVal eBTTech As bt_edr_base.BTTechnologyType) As Boolean
        Return fnOUTTestPreparation(PS, OUTParameters, eBTTech, bt_edr_base.PacketType.NULL)
    End Function


    Public Function fnOUTTestPreparation(ByRef PS As IPowerSupply, ByRef OUTParameters As edr_out_parameters, ByVal eBTTech As bt_edr_base.BTTechnologyType, ByVal ePackettype As bt_edr_base.PacketType) As Boolean
        Return fnOUTTestPreparation(PS, OUTParameters, eBTTech, ePackettype, bt_edr_base.LECoded.None, False)
    End Function

    Public Function fnOUTTestPreparation(ByRef PS As IPowerSupply, ByRef OUTParameters As edr_out_parameters, ByVal eBTTech As bt_edr_base.BTTechnologyType, ByVal ePackettype As bt_edr_base.PacketType, ByVal eLECoded As bt_edr_base.LECoded, ByVal bStableModulationIndex As Boolean) As Boolean

        fnOUTTestPreparation = True

        ' Switch on and reset OUT for LE and Classic
        Dim CommandStruct_SwitchOn As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_SwitchOn)
        Select Case CommandStruct_SwitchOn.eControlHardware
            Case CONTROL_HARDWARE.HW_USEPS
                If gsPSActive Then
                    PS.PowerOff()
                    System.Threading.Thread.Sleep(1000)
                    PS.PowerOn()
                    Me.AddReportLogEntry("PS: OUT power supply is switched: On" + vbNewLine, False)
                    Dim waituntil As DateTime = DateTime.Now.AddSeconds(gdPSDelayTimeSec)
                    While DateTime.Now < waituntil
                        System.Threading.Thread.Sleep(1000)
                    End While
                End If
            Case CONTROL_HARDWARE.HW_SkipCommand
                Me.AddReportLogEntry("OUT: OUT switch on: skipped", False)
            Case CONTROL_HARDWARE.HW_Manual
                If Not gsPSActive Then

                    CommandStruct_SwitchOn.sCommandInHexStr = "OUT: Please switch OUT: On"

                    If edr_out_parameters.SendOutCommand(CommandStruct_SwitchOn) Then
                        Me.AddReportLogEntry("USER: OUT switch on: OK.", False)
                    Else
                        fnOUTTestPreparation = False
                        Throw New EMMIException("USER: OUT switch on: failed")
                    End If
                End If
            Case Else
                If edr_out_parameters.SendOutCommand(CommandStruct_SwitchOn) Then
                    Me.AddReportLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_SwitchOn.eControlHardware.ToString()) & ": OUT switch on: OK.", False)
                Else
                    fnOUTTestPreparation = False
                    Throw New EMMIException(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_SwitchOn.eControlHardware.ToString()) & ": OUT switch on: failed")
                End If
        End Select

        If eBTTech = bt_edr_base.BTTechnologyType.BR_EDR Then

            fnOUTTestPreparation = fnOUTTestPreparationClassic(OUTParameters)

        Else

            fnOUTTestPreparation = fnOUTTestPreparationLE(OUTParameters, ePackettype, eLECoded, bStableModulationIndex)

        End If

        Return fnOUTTestPreparation
    End Function


    Public Function fnOUTTestPreparationClassic(ByRef OUTParameters As edr_out_parameters) As Boolean
        fnOUTTestPreparationClassic = True

        Dim CommandStruct_Reset As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_Classic_Reset)

        Select Case CommandStruct_Reset.eControlHardware
            Case CONTROL_HARDWARE.HW_SkipCommand
                Me.AddReportLogEntry("OUT: OUT reset: skipped", True)

            Case CONTROL_HARDWARE.HW_Manual
                CommandStruct_Reset.sCommandInHexStr = "OUT: Please reset the OUT."

                If edr_out_parameters.SendOutCommand(CommandStruct_Reset) Then
                    Me.AddReportLogEntry("USER: OUT reset: OK.", True)
                Else
                    fnOUTTestPreparationClassic = False
                    Throw New OUTException("USER: OUT reset: failed")
                End If

            Case Else
                If edr_out_parameters.SendOutCommand(CommandStruct_Reset) Then
                    Me.AddReportLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_Reset.eControlHardware.ToString()) & ": OUT reset: OK.", True)
                Else
                    fnOUTTestPreparationClassic = False
                    Throw New OUTException(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_Reset.eControlHardware.ToString()) & ": OUT reset: failed")
                End If

        End Select

        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_Reset.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_Reset & ": Send: " & CommandStruct_Reset.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_Reset.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_Reset & ": Expected: " & CommandStruct_Reset.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_Reset.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_Reset & ": Received: " & CommandLineInterface.sDebugModeLastReceived)

        'SEF command:
        Dim CommandStruct_SEF As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_Classic_SEF)
        Select Case CommandStruct_SEF.eControlHardware
            Case CONTROL_HARDWARE.HW_SkipCommand
                Me.AddDetailLogEntry(": Set event filter: skipped.")

            Case CONTROL_HARDWARE.HW_Manual
                Me.AddDetailLogEntry(": Set event filter: skipped manual.")

            Case Else
                If edr_out_parameters.SendOutCommand(CommandStruct_SEF) Then
                    Me.AddReportLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_SEF.eControlHardware.ToString()) & ": Set event filter: OK.", True)
                Else
                    fnOUTTestPreparationClassic = False
                    Throw New OUTException(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_SEF.eControlHardware.ToString()) & ": Set event filter: failed")
                End If
        End Select

        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_SEF.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_SEF & ": Send: " & CommandStruct_SEF.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_SEF.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_SEF & ": Expected: " & CommandStruct_SEF.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_SEF.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_SEF & ": Received: " & CommandLineInterface.sDebugModeLastReceived)

        'WSE command:
        Dim CommandStruct_WSE As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_Classic_WSE)

        Select Case CommandStruct_WSE.eControlHardware
            Case CONTROL_HARDWARE.HW_SkipCommand
                Me.AddDetailLogEntry(": Write scan enable: skipped")

            Case CONTROL_HARDWARE.HW_Manual
                Me.AddDetailLogEntry(": Write scan enable: skipped manual.")

            Case Else
                If edr_out_parameters.SendOutCommand(CommandStruct_WSE) Then
                    Me.AddReportLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_WSE.eControlHardware.ToString()) & ": Write scan enable: OK.", True)
                Else
                    fnOUTTestPreparationClassic = False
                    Throw New OUTException(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_WSE.eControlHardware.ToString()) & ": Write scan enable: failed")
                End If
        End Select

        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_WSE.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_WSE & ": Send: " & CommandStruct_WSE.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_WSE.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_WSE & ": Expected: " & CommandStruct_WSE.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct_WSE.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_WSE & ": Received: " & CommandLineInterface.sDebugModeLastReceived)

        Dim CommandStruct As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_Classic_EDUTM)
        Select Case CommandStruct.eControlHardware
            Case CONTROL_HARDWARE.HW_SkipCommand
                Me.AddReportLogEntry("OUT: OUT set under test mode: skipped" & vbNewLine, True)

            Case CONTROL_HARDWARE.HW_Manual
                CommandStruct.sCommandInHexStr = "OUT: Please put the OUT in to Test Mode"
                If edr_out_parameters.SendOutCommand(CommandStruct) Then
                    Me.AddReportLogEntry("USER: : OUT set under test mode: OK." & vbNewLine, True)
                Else
                    fnOUTTestPreparationClassic = False
                    Throw New OUTException("USER: ERROR: OUT test mode: failed")
                End If

            Case Else
                If edr_out_parameters.SendOutCommand(CommandStruct) Then
                    Me.AddReportLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct.eControlHardware.ToString()) & ": OUT set under test mode: OK." & vbNewLine, True)
                Else
                    fnOUTTestPreparationClassic = False
                    Throw New OUTException(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct.eControlHardware.ToString()) & ": OUT set under testmode: failed")
                End If
        End Select

        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_EDUTM & ": Send: " & CommandStruct.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_EDUTM & ": Expected: " & CommandStruct.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct.eControlHardware.ToString()) & ": " & gs_CommandName_Classic_EDUTM & ": Received: " & CommandLineInterface.sDebugModeLastReceived)

        Return fnOUTTestPreparationClassic

    End Function


    Public Function fnOUTTestPreparationLE(ByRef OUTParameters As edr_out_parameters, ByVal ePackettype As bt_edr_base.PacketType, ByVal eLECoded As bt_edr_base.LECoded, ByVal bStableModulationIndex As Boolean) As Boolean
        fnOUTTestPreparationLE = True
        Dim Command As cOutCommands
        Dim PayLoadParam As cOutParameterSet

        ' Reset OUT
        Command = Me.fnGetCommandInfoByName(gs_CommandName_LE_Reset)
        Select Case Command.eControlHardware
            Case CONTROL_HARDWARE.HW_SkipCommand
                Me.AddReportLogEntry("OUT: OUT reset: skipped", False)
            Case CONTROL_HARDWARE.HW_Manual
                Command.sCommandInHexStr = "OUT: Please reset the OUT."
                If edr_out_parameters.SendOutCommand(Command) Then
                    Me.AddReportLogEntry("USER: OUT reset: OK.", False)
                Else
                    fnOUTTestPreparationLE = False
                    Throw New OUTException("USER: OUT reset: failed")
                End If
            Case CONTROL_HARDWARE.HW_TwoWire
                PayLoadParam = New cOutParameterSet

                If ePackettype = bt_edr_base.PacketType.LE_2Mbps Then
                    PayLoadParam.PHY = 8
                ElseIf ePackettype = bt_edr_base.PacketType.LE_LR Then
                    If eLECoded = bt_edr_base.LECoded.SEight Then
                        PayLoadParam.PHY = 12
                    Else
                        PayLoadParam.PHY = 16
                    End If
                Else
                    PayLoadParam.PHY = 4
                End If

                If bStableModulationIndex Then
                    PayLoadParam.StableModulationIndex = 4
                Else
                    PayLoadParam.StableModulationIndex = 0
                End If

                PayLoadParam.PacketLength = GetPacketLength(OUTParameters, ePackettype, eLECoded)

                If edr_out_parameters.SendOutCommand(Command, PayLoadParam) Then
                    Me.AddReportLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": OUT reset: OK.", False)
                Else
                    fnOUTTestPreparationLE = False
                    Throw New OUTException(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": OUT reset: failed")
                End If
            Case Else
                If edr_out_parameters.SendOutCommand(Command) Then
                    Me.AddReportLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": OUT reset: OK.", False)
                Else
                    fnOUTTestPreparationLE = False
                    Throw New OUTException(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": OUT reset: failed")
                End If
        End Select

        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_Reset & ": Send: " & Command.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_Reset & ": Expected: " & Command.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_Reset & ": Received: " & CommandLineInterface.sDebugModeLastReceived)

        Return fnOUTTestPreparationLE
    End Function

    Private Function GetPacketLength(ByRef OUTParameters As edr_out_parameters, ByVal ePackettype As bt_edr_base.PacketType, ByVal eLECoded As bt_edr_base.LECoded) As Integer

        Dim intPacketLength As Integer = 0

        If OUTParameters.TestType = bt_edr_base.TestType.Receiver Then

            If ePackettype = bt_edr_base.PacketType.LE_2Mbps Then
                intPacketLength = OUTParameters.OutMaxPayloadLengthRX_LE_2M
            ElseIf ePackettype = bt_edr_base.PacketType.LE_LR Then
                If eLECoded = bt_edr_base.LECoded.SEight Then
                    intPacketLength = OUTParameters.OutMaxPayloadLengthRX_LE_LRS8
                Else
                    intPacketLength = OUTParameters.OutMaxPayloadLengthRX_LE_LRS2
                End If
            Else
                intPacketLength = OUTParameters.OutMaxPayloadLengthRX_LE
            End If

        ElseIf OUTParameters.TestType = bt_edr_base.TestType.Transmitter Then

            If ePackettype = bt_edr_base.PacketType.LE_2Mbps Then
                intPacketLength = OUTParameters.OutMaxPayloadLengthTX_LE_2M
            ElseIf ePackettype = bt_edr_base.PacketType.LE_LR Then
                If eLECoded = bt_edr_base.LECoded.SEight Then
                    intPacketLength = OUTParameters.OutMaxPayloadLengthTX_LE_LRS8
                Else
                    intPacketLength = OUTParameters.OutMaxPayloadLengthTX_LE_LRS2
                End If
            Else
                intPacketLength = OUTParameters.OutMaxPayloadLengthTX_LE
            End If

        End If

        Return intPacketLength

    End Function


    'Input: 2402 MHz
    'Output: 00
    Private Function GetLeTxRxFrequencyIndexInHex(ByVal iFreq As Integer) As String

        iFreq = (iFreq - 2402) / 2

        Return iFreq.ToString("X2")
    End Function

    Private Function getInstructionMessageforDirectTXMode(ByVal iFrequency_MHz As Integer, ByVal ePayloadpattern As Payload) As String
        Return getInstructionMessageforDirectTXMode(iFrequency_MHz, ePayloadpattern, 37, False)
    End Function

    Private Function getInstructionMessageforDirectTXMode(ByVal iFrequency_MHz As Integer, ByVal ePayloadpattern As Payload, ByVal iPayloadLength_Byte As Integer, ByVal emmiMode As Boolean) As String
        Dim PayloadText As String = ""

        Select Case ePayloadpattern
            Case Payload.PRBS9
                PayloadText = " prbs9"
            Case Payload.FOURONES_FOURZEROS
                PayloadText = " 11110000"
            Case Payload.ONEZERO_ONEZERO
                PayloadText = " 10101010"
            Case Else
                Throw New Exception("ERROR: OUT: Selected payload pattern: not supported")
        End Select

        Dim InstructionMessage As String = "OUT: Please set OUT to direct TX mode with following parameters:" &
         vbNewLine & "Tx Frequency: " & iFrequency_MHz.ToString &
         " MHz" & vbNewLine &
         "Payload length: " & iPayloadLength_Byte.ToString & " Bytes" & vbNewLine &
         "Payload pattern: " & Me.fnParameter_Enum_to_string(ePayloadpattern)

        Dim EMMICommand As String = "BLE_Transmitter_Test " & iFrequency_MHz.ToString & " " & iPayloadLength_Byte.ToString & PayloadText

        If emmiMode And gsEmmiMode Then
            InstructionMessage = EMMICommand
        End If

        Return InstructionMessage
    End Function

    Public Function fnPutLEOUTInDirectTXMode(ByVal OUTParameters As edr_out_parameters, ByVal ePackettype As bt_edr_base.PacketType, ByVal iFrequency_MHz As Integer, ByVal ePayloadpattern As Payload) As Boolean
        Return fnPutLEOUTInDirectTXMode(OUTParameters, ePackettype, iFrequency_MHz, ePayloadpattern, 37)
    End Function

    Public Function fnPutLEOUTInDirectTXMode(ByVal OUTParameters As edr_out_parameters, ByVal ePackettype As bt_edr_base.PacketType, ByVal iFrequency_MHz As Integer, ByVal ePayloadpattern As Payload, ByVal iPayloadLength_Byte As Integer) As Boolean
        fnPutLEOUTInDirectTXMode = True
        Dim strHCIPayloadPartForPayloadPattern As String

        strHCIPayloadPartForPayloadPattern = Me.fnGetHciHexCodeStringForPayLoad(ePayloadpattern).Replace("0x", "")
        Dim Command As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_LE_TxTest)

        Dim PayLoadParam As New cOutParameterSet
        PayLoadParam.Frequency = iFrequency_MHz
        PayLoadParam.PacketLength = iPayloadLength_Byte
        PayLoadParam.Payload = ePayloadpattern

        Select Case Command.eControlHardware
            Case CONTROL_HARDWARE.HW_USB, CONTROL_HARDWARE.HW_RS232, CONTROL_HARDWARE.HW_BTCLI, CONTROL_HARDWARE.HW_ADB, CONTROL_HARDWARE.HW_CSRUSB, CONTROL_HARDWARE.HW_CSRSPI, CONTROL_HARDWARE.HW_CSRuEnergy, CONTROL_HARDWARE.HW_SSH
                ' LE tester instruct 0x 50 20 74 <LE Transmitter Test: Tx "Frequency", Length_of_Test_Data, Packet_Payload>

                Command.sCommandInHexStr = Command.sCommandInHexStr & Me.GetLeTxRxFrequencyIndexInHex(iFrequency_MHz) & iPayloadLength_Byte.ToString("X2") & strHCIPayloadPartForPayloadPattern

            Case CONTROL_HARDWARE.HW_TwoWire
                '2wire does not support LE yet
            Case CONTROL_HARDWARE.HW_Manual
                Command.sCommandInHexStr = getInstructionMessageforDirectTXMode(iFrequency_MHz, ePayloadpattern, iPayloadLength_Byte, False)
        End Select

        fnPutLEOUTInDirectTXMode = edr_out_parameters.SendOutCommand(Command, PayLoadParam)

        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TxTest & ": Send: " & Command.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TxTest & ": Expected: " & Command.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TxTest & ": Received: " & CommandLineInterface.sDebugModeLastReceived)

        Return fnPutLEOUTInDirectTXMode
    End Function

    Public Function fnPutLEOUTInDirectRXMode(ByVal OUTParameters As edr_out_parameters, ByVal ePackettype As bt_edr_base.PacketType, ByVal iFrequency_MHz As Integer) As Boolean
        fnPutLEOUTInDirectRXMode = True

        Dim Command As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_LE_RxTest)

        Dim PayLoadParam As New cOutParameterSet
        PayLoadParam.Frequency = iFrequency_MHz

        Select Case Command.eControlHardware
            Case CONTROL_HARDWARE.HW_USB, CONTROL_HARDWARE.HW_RS232, CONTROL_HARDWARE.HW_BTCLI, CONTROL_HARDWARE.HW_ADB, CONTROL_HARDWARE.HW_CSRUSB, CONTROL_HARDWARE.HW_CSRSPI, CONTROL_HARDWARE.HW_CSRuEnergy, CONTROL_HARDWARE.HW_SSH

                'LE tester instruct     0x  18 20 74    <LE Receiver Test: Rx "Frequency">
                Command.sCommandInHexStr = Command.sCommandInHexStr & Me.GetLeTxRxFrequencyIndexInHex(iFrequency_MHz).Replace("0x", "")
            Case CONTROL_HARDWARE.HW_TwoWire
                '2wire does not support LE yet
            Case CONTROL_HARDWARE.HW_Manual
                Command.sCommandInHexStr = "OUT: Please set OUT to direct RX mode with following parameters:" & vbNewLine & "Rx Frequency: " & iFrequency_MHz.ToString & " MHz"
        End Select

        fnPutLEOUTInDirectRXMode = edr_out_parameters.SendOutCommand(Command, PayLoadParam)

        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_RxTest & ": Send: " & Command.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_RxTest & ": Expected: " & Command.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_RxTest & ": Received: " & CommandLineInterface.sDebugModeLastReceived)

        Return fnPutLEOUTInDirectRXMode
    End Function

    Public Function fnPutLEOUTInDirectTXMode_2M(ByVal OUTParameters As edr_out_parameters, _
                                                ByVal ePackettype As bt_edr_base.PacketType, _
                                                ByVal iFrequency_MHz As Integer, _
                                                ByVal ePayloadpattern As Payload, _
                                                ByVal iPayloadLength_Byte As Integer) As Boolean

        Return fnPutLEOUTInDirectTXMode_2M(OUTParameters, ePackettype, iFrequency_MHz, ePayloadpattern, iPayloadLength_Byte, bt_edr_base.LECoded.None)

    End Function

    Public Function fnPutLEOUTInDirectTXMode_2M(ByVal OUTParameters As edr_out_parameters, _
                                                ByVal ePackettype As bt_edr_base.PacketType, _
                                                ByVal iFrequency_MHz As Integer, _
                                                ByVal ePayloadpattern As Payload, _
                                                ByVal iPayloadLength_Byte As Integer, _
                                                ByVal eLECoded As bt_edr_base.LECoded) As Boolean

        fnPutLEOUTInDirectTXMode_2M = True
        Dim strHCIPayloadPartForPayloadPattern As String

        strHCIPayloadPartForPayloadPattern = Me.fnGetHciHexCodeStringForPayLoad(ePayloadpattern).Replace("0x", "")

        Dim Command As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_LE_TxTest_2M)

        'Payload.None.0,  Payload.AllOne.1, Payload.ALLZERO.2,  Payload.PRBS9.3, Payload.FOURONES_FOURZEROS.4
        ' Payload.ONEZERO_ONEZERO.5, Payload.PRBS15.6
        ' Payload.DEFAULTPAYLOAD.7
        Dim intPHY As Integer = 0

        If ePackettype = bt_edr_base.PacketType.LE_2Mbps Then
            intPHY = 2
        ElseIf ePackettype = bt_edr_base.PacketType.LE_LR Then
            If eLECoded = bt_edr_base.LECoded.SEight Then
                intPHY = 3
            Else
                intPHY = 4
            End If
        Else
            intPHY = 1
        End If

        Dim PayLoadParam As New cOutParameterSet
        PayLoadParam.Frequency = iFrequency_MHz
        PayLoadParam.Payload = ePayloadpattern
        PayLoadParam.PacketLength = iPayloadLength_Byte
        PayLoadParam.PHY = intPHY


        Select Case Command.eControlHardware
            Case CONTROL_HARDWARE.HW_USB, CONTROL_HARDWARE.HW_RS232, CONTROL_HARDWARE.HW_BTCLI, CONTROL_HARDWARE.HW_ADB, CONTROL_HARDWARE.HW_CSRUSB, CONTROL_HARDWARE.HW_CSRSPI, CONTROL_HARDWARE.HW_CSRuEnergy, CONTROL_HARDWARE.HW_SSH


                'LE tester instruct   0x  50 20 74       <LE Transmitter Test: Tx "Frequency", Length_of_Test_Data, Packet_Payload>

                Command.sCommandInHexStr = Command.sCommandInHexStr & Me.GetLeTxRxFrequencyIndexInHex(iFrequency_MHz).Replace("0x", "") & iPayloadLength_Byte.ToString("X2") & strHCIPayloadPartForPayloadPattern & intPHY.ToString("X2")
            Case CONTROL_HARDWARE.HW_TwoWire
                '2wire does not support LE yet
            Case CONTROL_HARDWARE.HW_Manual
                Command.sCommandInHexStr = getInstructionMessageforDirectTXMode(iFrequency_MHz, ePayloadpattern, iPayloadLength_Byte, False)
        End Select

        PayLoadParam.PacketLength = GetPacketLength(OUTParameters, ePackettype, eLECoded)

        fnPutLEOUTInDirectTXMode_2M = edr_out_parameters.SendOutCommand(Command, PayLoadParam)

        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TxTest_2M & ": Send: " & Command.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TxTest_2M & ": Expected: " & Command.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TxTest_2M & ": Received: " & CommandLineInterface.sDebugModeLastReceived)

        Return fnPutLEOUTInDirectTXMode_2M
    End Function

    Public Function fnPutLEOUTInDirectRXMode_2M(ByVal OUTParameters As edr_out_parameters, ByVal ePackettype As bt_edr_base.PacketType, ByVal bStableModulationIndex As Boolean, ByVal iFrequency_MHz As Integer, Optional ByVal eLECoded As bt_edr_base.LECoded = bt_edr_base.LECoded.None) As Boolean

        fnPutLEOUTInDirectRXMode_2M = True

        Dim Command As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_LE_RxTest_2M)

        Dim iModulationIndex As Integer
        Dim intPHY As Integer = 0

        If ePackettype = bt_edr_base.PacketType.LE_2Mbps Then
            intPHY = 2
        ElseIf ePackettype = bt_edr_base.PacketType.LE_LR Then
            intPHY = 3
        Else
            intPHY = 1
        End If

        iModulationIndex = 0
        If bStableModulationIndex Then
            iModulationIndex = 1
        End If

        Dim PayLoadParam As New cOutParameterSet
        PayLoadParam.Frequency = iFrequency_MHz
        PayLoadParam.PHY = intPHY
        PayLoadParam.StableModulationIndex = iModulationIndex


        Select Case Command.eControlHardware
            Case CONTROL_HARDWARE.HW_USB, CONTROL_HARDWARE.HW_RS232, CONTROL_HARDWARE.HW_BTCLI, CONTROL_HARDWARE.HW_ADB, CONTROL_HARDWARE.HW_CSRUSB, CONTROL_HARDWARE.HW_CSRSPI, CONTROL_HARDWARE.HW_CSRuEnergy, CONTROL_HARDWARE.HW_SSH

                'LE tester instruct      0x  58 20 74 02 00     <LE Receiver Test 2M: Rx "Frequency", PHY, Modulation Index>
                Command.sCommandInHexStr = Command.sCommandInHexStr & Me.GetLeTxRxFrequencyIndexInHex(iFrequency_MHz).Replace("0x", "") & intPHY.ToString("X2") & iModulationIndex.ToString("X2")

            Case CONTROL_HARDWARE.HW_TwoWire
                '2wire does not support LE yet
            Case CONTROL_HARDWARE.HW_Manual
                Command.sCommandInHexStr = "OUT: Please set OUT to direct RX mode with following parameters:" & vbNewLine & "Rx Frequency: " & iFrequency_MHz.ToString & " MHz" & vbNewLine & "PHY: " & intPHY.ToString & vbNewLine & "Modulation Index: " & bStableModulationIndex.ToString

        End Select

        PayLoadParam.PacketLength = GetPacketLength(OUTParameters, ePackettype, eLECoded)

        fnPutLEOUTInDirectRXMode_2M = edr_out_parameters.SendOutCommand(Command, PayLoadParam)

        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_RxTest_2M & ": Send: " & Command.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_RxTest_2M & ": Expected: " & Command.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_RxTest_2M & ": Received: " & CommandLineInterface.sDebugModeLastReceived)

        Return fnPutLEOUTInDirectRXMode_2M
    End Function

    Public Function fnGetHciHexCodeStringForPayLoad(ByVal payloadType As Payload) As String
        'ALLONE.1,  ALLZERO.2,
        'PRBS9.3 (either in sequence or inverted)
        '11110000.4
        '10101010.5
        'PRBS15.6
        'Default.7
        'Payload.None.0,  Payload.AllOne.1, Payload.ALLZERO.2,  Payload.PRBS9.3, Payload.FOURONES_FOURZEROS.4
        Return Integer.Parse(payloadType.ToString("d")).ToString("X2")
    End Function

    Public Function fnGetCommandInfoByName(ByVal cmdName As String) As cOutCommands

        Dim sOutCommandXmlFullName As String = gsOutputPath & gsOutCode & gsOutSample & gsDefaultOutCmdFileName
        Dim cmd As cOutCommands
        Dim oCmdCol As cOutCommandCollection = Nothing
        Dim i As Short = 2
        Try
            If Not (System.IO.File.Exists(sOutCommandXmlFullName)) Then
                ' Copy from temp directory to test directory.
                System.IO.File.Copy(gsOutputPath & gsDefaultOutCmdFileName, sOutCommandXmlFullName)

                ' Start the explorer.
                Dim dialog As cOUT_Command_Definition_Dialog
                dialog = New cOUT_Command_Definition_Dialog(False, True)
                dialog.StartPosition = Windows.Forms.FormStartPosition.CenterScreen
                dialog.TopLevel = True
                dialog.ShowInTaskbar = True
                If dialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                End If

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Try
            Dim docNodes As New Xml.XmlDocument()
            docNodes.Load(sOutCommandXmlFullName)
            Dim cmdnode As Xml.XmlElement = docNodes.DocumentElement.ChildNodes(0)

            For Each XmlChildNode As Xml.XmlElement In cmdnode.ChildNodes
                i = i + 2
                If XmlChildNode.Name = "cOutCommands" Then
                    ' Looking for old files.
                    For Each Grandchild As Xml.XmlElement In XmlChildNode.ChildNodes
                        i = i + 1
                        If (Grandchild.Name = "eCommandMode") Then
                            Dim msg As String = vbNewLine & "ERROR: The XML command configuration file (" & sOutCommandXmlFullName & ") line " & i.ToString & " indicates the wrong version and cannot be used." & vbNewLine &
                              "Please alter the file to have the following structure and fields for the <cmdList> node:" & vbNewLine & vbNewLine &
                              "<cOutCommands>" & vbNewLine &
                              vbTab & "<sCommandName>Reset</sCommandName>" & vbNewLine &
                              vbTab & "<eControlHardware>SKIPCOMMAND</eControlHardware>" & vbNewLine &
                              vbTab & "<eProtocol>HCI</eProtocol>" & vbNewLine &
                              vbTab & "<eCommandType>QUERY</eCommandType>" & vbNewLine &
                              vbTab & "<sCommandInHexStr>0x01030C00</sCommandInHexStr>" & vbNewLine &
                              vbTab & "<sCommandResponseInHex>0x040E0401030CFF</sCommandResponseInHex>" & vbNewLine &
                              vbTab & "<sResultStringInHex>0x00</sResultStringInHex>" & vbNewLine &
                              vbTab & "<IsOperationSuccess>false</IsOperationSuccess>" & vbNewLine &
                              "</cOutCommands>" & vbNewLine & vbNewLine &
                              "eControlHardware can be RS232,USB,MANUAL,EMMI,USEPS,or SKIPCOMMAND." & vbNewLine &
                              "eProtocol can be HCI or TWOWIRE."
                            Me.AddReportLogEntry(msg, True)
                            Me.OpenFileWithNotepad(sOutCommandXmlFullName)
                            Throw New Exception("The system cannot continue until this problem has been resolved")
                        End If
                    Next
                End If
            Next

            oCmdCol = DirectCast(ute.LoadConfigurationFromXml(sOutCommandXmlFullName, GetType(cOutCommandCollection)), cOutCommandCollection)

        Catch ex As Exception
            Throw New Exception(ex.Message & " around line " & i.ToString & " in file " & sOutCommandXmlFullName)
        End Try

        cmd = oCmdCol.GetCommandByName(cmdName)

        If (cmd.sCommandName.Substring(0, 2) = "Le") Then
            cmd.sCommandName = "LE" + cmd.sCommandName.Substring(2)
        End If

        Return cmd
    End Function

    Private Sub OpenFileWithNotepad(ByVal FileName As String)
        Dim myProc As New Process()
        myProc.StartInfo.FileName = "notepad.exe"
        myProc.StartInfo.Arguments = FileName
        myProc.Start()
    End Sub

    Public Function fnEndLETest(ByVal OUTParameters As edr_out_parameters, ByVal ePackettype As bt_edr_base.PacketType) As Boolean
        Return fnEndLETest(OUTParameters, ePackettype, -1)
    End Function

    Public Function fnEndLETest(ByVal OUTParameters As edr_out_parameters, ByVal ePackettype As bt_edr_base.PacketType, ByRef dNumberOfReceivedPackets As Integer) As Boolean
        Return fnEndLETest(OUTParameters, ePackettype, dNumberOfReceivedPackets, 1350, 1500)
    End Function

    Public Function fnEndLETest(ByVal OUTParameters As edr_out_parameters, ByVal ePackettype As bt_edr_base.PacketType, ByRef dNumberOfReceivedPackets As Integer, ByVal MINPACKETS As Integer, ByVal MAXPACKETS As Integer) As Boolean
        fnEndLETest = True

        Dim sInputString As String = "" ' Input string.
        Dim Command As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_LE_TestEnd)
        Dim x As Integer

        Select Case Command.eControlHardware
            Case CONTROL_HARDWARE.HW_TwoWire
            Case CONTROL_HARDWARE.HW_Manual
                If dNumberOfReceivedPackets <> -1 Then
                    x = 0
                    Do
                        If m_BT.Simulated Then
                            Dim myRandom As New Random
                            dNumberOfReceivedPackets = myRandom.Next(MINPACKETS, MAXPACKETS)
                            Exit Do
                        End If

                        sInputString = InputBox("OUT: Please end the current test on OUT side and enter the number of received packets into the input box.", "OUT: User Interaction needed", "#")

                        x = x + 1
                    Loop Until (fnConvertStringToInteger(sInputString, dNumberOfReceivedPackets) Or x > 2)

                    If x > 2 Then
                        fnEndLETest = False
                        Throw New USERCancelException("WARNING: Ending test on OUT side: canceled")
                    End If
                Else
                    MsgBox("OUT: Please end the current test on the OUT side", MsgBoxStyle.SystemModal, "Interaction to OUT required")
                End If
        End Select

        If Command.eControlHardware <> CONTROL_HARDWARE.HW_Manual Then
            fnEndLETest = edr_out_parameters.SendOutCommand(Command)
        End If

        ' Return the proper number of packets.
        If fnEndLETest Then
            If Command.eControlHardware <> CONTROL_HARDWARE.HW_Manual Then
                dNumberOfReceivedPackets = Convert.ToInt32(Command.sResultStringInHex.Replace("-", ""), 16)
            End If
        End If


        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TestEnd & ": Send: " & Command.sCommandInHexStr)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TestEnd & ": Response: " & Command.sCommandResponseInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TestEnd & ": Result: " & Command.sResultStringInHex)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TestEnd & ": Packets: " & dNumberOfReceivedPackets.ToString)
        Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(Command.eControlHardware.ToString()) & ": " & gs_CommandName_LE_TestEnd & ": Received: " & CommandLineInterface.sDebugModeLastReceived)
        Return fnEndLETest
    End Function

    Public Function fnOUTTestFinish(ByRef PS As IPowerSupply, ByRef OUTParameters As edr_out_parameters, ByVal eBTTech As bt_edr_base.BTTechnologyType) As Boolean
        fnOUTTestFinish = True

        Dim CommandStruct As cOutCommands = Me.fnGetCommandInfoByName(gs_CommandName_SwitchOff)
        Select Case CommandStruct.eControlHardware
            Case CONTROL_HARDWARE.HW_SkipCommand
                Me.AddDetailLogEntry("OUT: OUT switch off: skipped")

            Case CONTROL_HARDWARE.HW_Manual
                If Not (gsPSActive) Then
                    CommandStruct.sCommandInHexStr = "OUT: Please switch OUT: Off"

                    If edr_out_parameters.SendOutCommand(CommandStruct) Then
                        Me.AddDetailLogEntry("USER: OUT switch off: OK.")
                    Else
                        fnOUTTestFinish = False
                        Throw New EMMIException("USER: OUT switch off: failed")
                    End If
                End If

            Case CONTROL_HARDWARE.HW_USEPS
                If gsPSActive Then
                    PS.PowerOff()
                    Me.AddDetailLogEntry("PS: OUT power supply is switched: Off" + vbNewLine)
                Else
                    Me.AddDetailLogEntry("PS: OUT power supply is switched: skipped" + vbNewLine)
                End If

            Case Else
                If edr_out_parameters.SendOutCommand(CommandStruct) Then
                    Me.AddDetailLogEntry(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct.eControlHardware.ToString()) & ": OUT switch off: OK.")
                Else
                    fnOUTTestFinish = False
                    Throw New EMMIException(Tree_Interface.convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(CommandStruct.eControlHardware.ToString()) & ": OUT switch off: failed")
                End If
        End Select
        Return fnOUTTestFinish
    End Function

    Protected Sub EMMIBeforeTesting(ByRef OUTParameters As edr_out_parameters, ByVal PS As IPowerSupply)
        Dim emmiCommand As String

        If gsPSActive Then
            PS.PowerOff()
            System.Threading.Thread.Sleep(1000)
            PS.PowerOn()
            Me.AddReportLogEntry("PS: OUT power supply is switched: On" + vbNewLine, False)
        End If

        emmiCommand = "switch on"
        If edr_out_parameters.Sent_EMMI(emmiCommand) Then
            Me.AddReportLogEntry("EMMI: OUT switch on: OK.", False)
        Else
            Throw New EMMIException("EMMI: ERROR: OUT Switch on: failed")
        End If

        emmiCommand = gs_CommandName_Classic_Reset.ToLower
        If edr_out_parameters.Sent_EMMI(emmiCommand) Then
            Me.AddReportLogEntry("EMMI: OUT reset: OK.", False)
        Else
            Throw New EMMIException("EMMI: ERROR: OUT reset: failed")
        End If

        emmiCommand = "testmode"
        If edr_out_parameters.Sent_EMMI(emmiCommand) Then
            Me.AddReportLogEntry("EMMI: OUT set under test mode: OK." + vbNewLine, False)
        Else
            Throw New EMMIException("EMMI: ERROR: OUT test mode: failed")
        End If
    End Sub

    Protected Sub EMMIAfterTesting(ByRef OUTParameters As edr_out_parameters, ByVal PS As IPowerSupply)

        Dim emmiCommand As String
        emmiCommand = "switch off"
        If edr_out_parameters.Sent_EMMI(emmiCommand) Then
            Me.AddReportLogEntry(vbNewLine + "EMMI: OUT switch off: OK.", False)
        Else
            Throw New EMMIException("EMMI: ERROR: OUT Switch off: failed")
        End If

        If gsPSActive Then
            PS.PowerOff()
            Me.AddReportLogEntry(vbNewLine + "PS: OUT power supply is switched: Off" + vbNewLine, False)
        End If
    End Sub

    ''' <summary>
    ''' Loads the current versions of the software, test spec and test case. Also loads the current OPERATOR NAME into the box.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub AddTestSystemInformationToReport()
        Dim FullName As String = Me.GetOperatorName()

        Me.AddReportLogEntry("Test System Software Version:".PadRight(ute.giNumOfSpaces) + ute.gsVersion, False)
        Me.ParametersFile_LogEntry("Test System Software Version", ute.gsVersion)
        Dim tsparts As String() = Split(gsTestSpecification, " ")
        Me.AddReportLogEntry("Test Specification:          ".PadRight(ute.giNumOfSpaces) + tsparts(0) & ".TS", False)
        Me.ParametersFile_LogEntry("Test Specification", tsparts(0) & ".TS")
        Me.AddReportLogEntry("Test Specification Version:          ".PadRight(ute.giNumOfSpaces) + tsparts(1), False)
        Me.ParametersFile_LogEntry("Test Specification Version", tsparts(1))
        Me.AddReportLogEntry("Test Case:".PadRight(ute.giNumOfSpaces) + Me.DisplayTestCaseName, False)
        Me.ParametersFile_LogEntry("Test Case", Me.DisplayTestCaseName)
        Me.AddReportLogEntry("Description:".PadRight(ute.giNumOfSpaces) + Me.DisplayTestCaseDescription, False)
        If Not String.IsNullOrEmpty(FullName) Then
            Me.AddReportLogEntry("Operator:".PadRight(ute.giNumOfSpaces) + FullName, False)
            Me.ParametersFile_LogEntry("Operator", FullName)
        End If

        Me.AddReportLogEntry(vbNewLine, False)
        Me.AddReportLogEntry("Test Case Parameters:", False)
        Me.AddReportLogEntry("-------------------------", False)

    End Sub

    Protected Sub LoadOutFromXml()

        ' GET THE OUT DATA FILE NAME
        Dim temp As String = gsOutputPath + gsOutCode + gsOutSample + "\" + gsOutCode + gsOutSample + ".xml"
        Me.AddDetailLogEntry("Test Step 0: Loaded out.xml: " & temp)

        If File.Exists(temp) Then
            Try
                ' Go get a copy of the OUT detailed data if it exists.
                m_OutParameters = DirectCast(ute.LoadConfigurationFromXml(temp, GetType(edr_out_parameters)), edr_out_parameters)

            Catch Ex As Exception
                Throw New OUTException("ERROR: Loading OUT parameter file: failed")
            End Try
        End If

        Me.fnGetCommandInfoByName(ute.gs_CommandName_Classic_Reset)

        ' Delay loopback flag if configured specifically for OUT
        gbDelayedLoopback = m_OutParameters.OutDelayedLoopback

    End Sub

    Protected Sub AddOUTInformationToReportLog(ByRef outCode As String, ByRef tempOUT As edr_out_parameters)
        AddOUTInformationToReportLog(outCode, tempOUT, 0, 37)
    End Sub

    Protected Sub AddOUTInformationToReportLog(ByRef outCode As String, ByRef tempOUT As edr_out_parameters, ByVal InterModTestNumber As Integer)
        AddOUTInformationToReportLog(outCode, tempOUT, InterModTestNumber, 37)
    End Sub

    ''' <summary>
    ''' Adds the Out Code out information to the report log
    ''' </summary>
    ''' <param name="outCode"></param>
    ''' <param name="tempOUT"></param>
    ''' <remarks></remarks>
    Protected Sub AddOUTInformationToReportLog(ByRef outCode As String, ByRef tempOUT As edr_out_parameters, ByVal InterModTestNumber As Integer, ByVal packetLength As Integer)
        AddOUTInformationToReportLog(outCode, tempOUT, InterModTestNumber, packetLength, 0, False)
    End Sub

    Protected Sub AddOUTInformationToReportLog(ByRef outCode As String, ByRef tempOUT As edr_out_parameters, ByVal InterModTestNumber As Integer, ByVal packetLength As Integer, ByVal imageFreq As Integer, ByVal showImageFreq As Boolean)

        ' Here comes all the OUT Information
        Me.AddReportLogEntry(vbNewLine, False)
        Me.AddReportLogEntry("OUT Parameters:", False)
        Me.AddReportLogEntry("-------------------------", False)
        Me.AddReportLogEntry("OUT Code:            ".PadRight(ute.giNumOfSpaces) + outCode, False)
        ' Add the Out Code to the Out Detail Parameter file.
        Me.ParametersFile_LogEntry("OUT Code", outCode)
        Me.AddReportLogEntry("OUT Sample No:           ".PadRight(ute.giNumOfSpaces) + tempOUT.OutSampleNo, False)
        ' Add the Serial Number to the Out Detail Parameter File.
        Me.ParametersFile_LogEntry("OUT Sample No", tempOUT.OutSampleNo)
        Me.AddReportLogEntry("OUT BD Address:          ".PadRight(ute.giNumOfSpaces) + ute.ByteArrayToString(tempOUT.OutBdAddress), False)
        Me.AddReportLogEntry("OUT Comment:             ".PadRight(ute.giNumOfSpaces) + tempOUT.OutComment.ToString(), False)

        Me.AddReportLogEntry("OUT Hardware Version:    ".PadRight(ute.giNumOfSpaces) + tempOUT.OutHWVersion.ToString(), False)

        Me.AddReportLogEntry("OUT Software Version:    ".PadRight(ute.giNumOfSpaces) + tempOUT.OutSWVersion.ToString(), False)

        ' Add the OUT Power Class into the Config.Log file.
        If ute.gsTestSpecification.Contains("RF-PHY") Then
            Me.AddReportLogEntry("OUT LE Power Class: ".PadRight(ute.giNumOfSpaces) + ute.gs_PowerClassLEStringOutput, False)
        Else
            Me.AddReportLogEntry("OUT Power Class: ".PadRight(ute.giNumOfSpaces) + ute.gs_PowerClassStringOutput, False)
        End If

        If (showImageFreq) Then
            Me.AddReportLogEntry("OUT Image Receive Frequency: ".PadRight(ute.giNumOfSpaces) + imageFreq.ToString("0") + " MHz", False)
        End If

        Me.AddReportLogEntry("OUT Additional Path Loss:".PadRight(ute.giNumOfSpaces) + tempOUT.OutAdditionalPathLoss.ToString() + " dB", False)

        Me.AddReportLogEntry("OUT Max. Antenna Gain:   ".PadRight(ute.giNumOfSpaces) + tempOUT.OutAntennaGain.ToString() + " dBi", False)

        ' Added for Intermodulation. The Intermodulation setting is only set for value other than 0 which is the default for the rest of the test cases.
        If Not (InterModTestNumber = 0) Then
            Me.AddReportLogEntry("OUT Intermodulation Number: ".PadRight(ute.giNumOfSpaces) + (CStr(InterModTestNumber)), False)
        End If

        ' These both the legacy and advanced power control indicators get dumped into the log,
        ' but should be overwritten on IQT startup by the currently loaded version
        Me.AddReportLogEntry("Legacy Power Control: ".PadRight(ute.giNumOfSpaces) + tempOUT.OutSupportsPowerControl.ToString(), False)
        Me.ParametersFile_LogEntry("Legacy Power Control", tempOUT.OutSupportsPowerControl.ToString())
        Me.AddReportLogEntry("Enhanced Power Control: ".PadRight(ute.giNumOfSpaces) + tempOUT.OutSupportsEnhancedPowerControl.ToString(), False)
        Me.ParametersFile_LogEntry("Enhanced Power Control", tempOUT.OutSupportsEnhancedPowerControl.ToString())

        Me.AddReportLogEntry("Power Control Delay:     ".PadRight(ute.giNumOfSpaces) + tempOUT.OutPowerControlDelay.ToString() + " ms", False)
        Me.AddReportLogEntry("Test Mode Delay:         ".PadRight(ute.giNumOfSpaces) + tempOUT.OutTestModeDelay.ToString() + " ms", False)

        If ute.gsTestSpecification.Contains("RF-PHY") Then
            If Me.DisplayTestCaseName.Contains("TRM") Then
                Me.AddReportLogEntry("Maximum TX Packet Length:".PadRight(ute.giNumOfSpaces) + packetLength.ToString() + " octets", False)
            ElseIf Me.DisplayTestCaseName.Contains("RCV") Then
                Me.AddReportLogEntry("Maximum RX Packet Length:".PadRight(ute.giNumOfSpaces) + packetLength.ToString() + " octets", False)
            End If
        End If

        Me.AddReportLogEntry("Delayed Loopback:         ".PadRight(ute.giNumOfSpaces) + tempOUT.OutDelayedLoopback.ToString() + vbNewLine, False)

        Me.AddReportLogEntry("Environmental Conditions:", False)
        Me.AddReportLogEntry("-------------------------", False)


        ' Thermal Tests.
        Select Case LCase(ute.gsTemperature)
            Case "normal"
                Me.AddReportLogEntry("Normal Temperature: ".PadRight(ute.giNumOfSpaces) + tempOUT.OutNT.ToString() + " °C", False)
                Me.ParametersFile_LogEntry("Temperature", "Normal")

            Case "low"
                Me.AddReportLogEntry("Low Temperature:    ".PadRight(ute.giNumOfSpaces) + tempOUT.OutLT.ToString() + " °C", False)
                Me.ParametersFile_LogEntry("Temperature", "Low")

            Case "high"
                Me.AddReportLogEntry("High Temperature:   ".PadRight(ute.giNumOfSpaces) + tempOUT.OutHT.ToString() + " °C", False)
                Me.ParametersFile_LogEntry("Temperature", "High")

            Case Else
                Me.AddReportLogEntry("Normal Temperature: ".PadRight(ute.giNumOfSpaces) + tempOUT.OutNT.ToString() + " °C", False)
                Me.ParametersFile_LogEntry("Temperature", "Normal")
                gsTemperature = "Normal"

        End Select

        ' Voltage Test.
        Select Case LCase(gsVoltage)

            Case "normal"
                Me.AddReportLogEntry("Normal Voltage:     ".PadRight(ute.giNumOfSpaces) + tempOUT.OutNV.ToString() + " V", False)
                Me.ParametersFile_LogEntry("Voltage", "Normal")

            Case "low"
                Me.AddReportLogEntry("Low Voltage:        ".PadRight(ute.giNumOfSpaces) + tempOUT.OutLV.ToString() + " V", False)
                Me.ParametersFile_LogEntry("Voltage", "Low")

            Case "high"
                Me.AddReportLogEntry("High Voltage:       ".PadRight(ute.giNumOfSpaces) + tempOUT.OutHV.ToString() + " V", False)
                Me.ParametersFile_LogEntry("Voltage", "High")

            Case Else
                Me.AddReportLogEntry("Normal Voltage:     ".PadRight(ute.giNumOfSpaces) + tempOUT.OutNV.ToString() + " V", False)
                Me.ParametersFile_LogEntry("Voltage", "Normal")
                gsVoltage = "Normal"
        End Select

        Me.AddReportLogEntry(vbNewLine, False)

    End Sub

    ''' <summary>
    ''' Determines the OUTs possible desired voltage level based on the set test condition of the runner sheet
    ''' </summary>
    ''' <returns>The OUT's desired voltage level in double, 0 if error occurs</returns>
    ''' <remarks>This function also assumes that the out parameters have been intialized by using
    '''  the load_out func in this class as well as the test condition globals being set.</remarks>
    Protected Function GetOUTDesiredVoltageLevel() As Double
        Dim desiredOUTVoltageLevel As Double = 0

        Try
            Select Case LCase(gsVoltage)
                Case "normal"
                    desiredOUTVoltageLevel = Double.Parse(m_OutParameters.OutNV)
                Case "low"
                    desiredOUTVoltageLevel = Double.Parse(m_OutParameters.OutLV)
                Case "high"
                    desiredOUTVoltageLevel = Double.Parse(m_OutParameters.OutHV)
            End Select
        Catch ex As Exception
            AddDetailLogEntry(ex.ToString())
            Throw New OUTException("ERROR: Could not retrieve OUT's Voltage Level.")
        End Try

        Return desiredOUTVoltageLevel

    End Function

    ''' <summary>
    ''' Calculate new PER Limit
    ''' </summary>
    ''' <param name="RXPacketLength"></param>
    ''' <returns></returns>
    ''' <remarks>Returns new LE PER limit with maximum packet length from the
    ''' <paramref name="RXPacketLength"/> - Length of RX paket in OUT.</remarks>
    Protected Function calculatePERBasedOnPacketLength(ByVal RXPacketLength As Integer) As Double

        Dim BER As Double
        Dim PER As Double = 30.8

        If (RXPacketLength = 37) Then
            BER = 0.1 / 100
        ElseIf (RXPacketLength >= 38 And RXPacketLength <= 63) Then
            BER = 0.064 / 100
        ElseIf (RXPacketLength >= 64 And RXPacketLength <= 127) Then
            BER = 0.034 / 100
        ElseIf (RXPacketLength >= 128 And RXPacketLength <= 255) Then
            BER = 0.017 / 100
        Else
            BER = 0.1 / 100
            RXPacketLength = 37
        End If

        'PER = (1 - p ^ 8n) * 100
        PER = (1 - (1 - (BER)) ^ ((RXPacketLength * 8) + 72)) * 100

        Me.AddDetailLogEntry("LE RX: calculatePERBasedOnPacketLength( " & RXPacketLength.ToString() & " ) -> " + PER.ToString())

        Return PER

    End Function

    Protected Sub ReportFirmwareVersion(ByVal baseFWList As String, ByVal suppFWList As String)

        If baseFWList.Contains("CBT") Then
            'Log uses HighLight Color so rather than logging individually, testcases will log all in one call to allow CBT versions to be easily extracted
            Firmware_CheckAndWarn(baseFWList, gsCbtValidatedVersion)

        ElseIf baseFWList.Contains("CMW") Then
            'Log uses HighLight Color so rather than logging individually, testcases will log all in one call to allow CBT versions to be easily extracted
            Firmware_CheckAndWarn(baseFWList, gsCmwBaseValidatedVersion)
            Firmware_CheckAndWarn(suppFWList, gsCmwSuppValidatedVersion)

        End If
    End Sub

    Private Sub Firmware_CheckAndWarn(ByVal firmwareList As String, ByVal validatedFirmwareList As String())
        Dim warningTriggered As Boolean = True

        AddReportLogEntry(firmwareList, True)

        For Each validatedFirmware As String In validatedFirmwareList
            If (firmwareList.Contains(validatedFirmware)) Then
                warningTriggered = False
                Exit For
            End If
        Next

        If warningTriggered Then
            AddReportLogEntry("WARNING: Current Bluetooth Tester firmware version is not a validated version. Validated Version: " & String.Join(" or ", validatedFirmwareList) & vbNewLine, True)
        End If

    End Sub

    Protected Sub GenerateNewReport()
        ' save first !
        m_userInterface.SaveLog(False)

        ' Then start a clean report
        m_userInterface.ClearLog(False)
        ' create new report file
        m_userInterface.StartNewLog()

    End Sub

    Protected Sub SetGraphTitle(ByVal TitleString As String)
        With gfChartCopy.C1Chart1
            .Header.Text = TitleString
        End With
    End Sub

    Protected Sub SetGraphAxisLable(ByVal XaxisLabel As String, ByVal YaxisLAbel As String)
        With gfChartCopy.C1Chart1
            .ChartArea.AxisX.Text = XaxisLabel
            .ChartArea.AxisY.Text = YaxisLAbel
        End With
    End Sub

    Protected Sub InitGraph()
        InitGraph(-1)
    End Sub

    Protected Sub InitGraph(ByVal limit As Double)
        With gfChartCopy.C1Chart1
            .Size = New Size(600, 200)
        End With
        gfChartCopy.C1Chart1.Reset()
        gfChartCopy.C1Chart1.BackColor = System.Drawing.Color.White

        ' add new series for measurement object
        With gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList
            Dim aSeries As ChartDataSeries = .AddNewSeries
            aSeries.SymbolStyle.Color = Color.Red
            aSeries.SymbolStyle.Shape = SymbolShapeEnum.None
            aSeries.LineStyle.Pattern = LinePatternEnum.Solid
            aSeries.LineStyle.Color = Color.Red
            aSeries.LineStyle.Thickness = 1
        End With

        If Not (limit = -1) Then

            gfChartCopy.limit = limit

            ' create series for limit
            With gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList
                Dim aSeries As ChartDataSeries = .AddNewSeries
                aSeries.SymbolStyle.Color = Color.Blue
                aSeries.SymbolStyle.Shape = SymbolShapeEnum.None
                aSeries.LineStyle.Pattern = LinePatternEnum.Solid
                aSeries.LineStyle.Color = Color.Blue
                aSeries.LineStyle.Thickness = 1
            End With

        End If

        gfChartCopy.limit1 = -1

    End Sub

    Protected Sub InitChart2DSetting()
        With gfChartCopy.C1Chart1
            .Size = New Size(600, 200)
        End With
        gfChartCopy.C1Chart1.Reset()
        gfChartCopy.C1Chart1.BackColor = System.Drawing.Color.White
        AddNewChartSeries("Limit", Color.Red)
        AddNewChartSeries("Measurement Result", Color.Blue)
        gfChartCopy.C1Chart1.Legend.Visible = True
        gfChartCopy.C1Chart1.Legend.Compass = CompassEnum.East
    End Sub

    Protected Sub AddNewChartSeries(ByVal seriesName As String, ByVal seriesColor As System.Drawing.Color)
        Dim mySeries As New ChartDataSeries
        mySeries.Label = seriesName
        mySeries.SymbolStyle.Shape = SymbolShapeEnum.None
        mySeries.LineStyle.Pattern = LinePatternEnum.Solid
        mySeries.LineStyle.Color = seriesColor
        mySeries.LineStyle.Thickness = 1
        mySeries.LegendEntry = True

        gfChartCopy.C1Chart1.ChartGroups.Group0.ChartData.SeriesList.Add(mySeries)
    End Sub

    Protected Sub InitGraphWithLimit(ByVal limit1 As Double, ByVal limit2 As Double)

        With gfChartCopy.C1Chart1
            .Size = New Size(600, 200)
        End With
        gfChartCopy.C1Chart1.Reset()
        gfChartCopy.C1Chart1.BackColor = System.Drawing.Color.White

        ' add new series for measurement object
        With gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList
            Dim aSeries As ChartDataSeries = .AddNewSeries
            aSeries.SymbolStyle.Color = Color.Red
            aSeries.SymbolStyle.Shape = SymbolShapeEnum.None
            aSeries.LineStyle.Pattern = LinePatternEnum.Solid
            aSeries.LineStyle.Color = Color.Blue
            aSeries.LineStyle.Thickness = 1
        End With

        gfChartCopy.limit = limit1

        ' create series for limit 1
        With gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList
            Dim aSeries As ChartDataSeries = .AddNewSeries
            aSeries.SymbolStyle.Color = Color.Red
            aSeries.SymbolStyle.Shape = SymbolShapeEnum.None
            aSeries.LineStyle.Pattern = LinePatternEnum.Dot
            aSeries.LineStyle.Color = Color.Red
            aSeries.LineStyle.Thickness = 1
        End With

        gfChartCopy.limit1 = limit2

        ' create series for limit 2
        With gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList
            Dim aSeries As ChartDataSeries = .AddNewSeries
            aSeries.SymbolStyle.Color = Color.Red
            aSeries.SymbolStyle.Shape = SymbolShapeEnum.None
            aSeries.LineStyle.Pattern = LinePatternEnum.Dot
            aSeries.LineStyle.Color = Color.Red
            aSeries.LineStyle.Thickness = 1
        End With
    End Sub

    ''' <summary>
    ''' Set the Column Width
    ''' </summary>
    ''' <param name="c"></param>
    ''' <param name="w"></param>
    ''' <remarks></remarks>
    Protected Sub SetCellWidth(ByVal c As Integer, ByVal w As Integer)
        Me.TestResultTable.SetCellWidth(c, w)
    End Sub

    ''' <summary>
    ''' Add measurement values to the graph
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Protected Sub AddGraphValue(ByVal x As Double, ByVal y As Double)
        ' add measurement result
        gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList(0).X.Add(x)
        gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList(0).Y.Add(y)

        ' add limit if the graph was initialized with one
        If Not (gfChartCopy.limit = -1) Then
            gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList(1).X.Add(x)
            gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList(1).Y.Add(gfChartCopy.limit)
        End If

        ' add second limit if the graph was initialized with one
        If Not (gfChartCopy.limit1 = -1) Then
            gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList(2).X.Add(x)
            gfChartCopy.C1Chart1.ChartGroups(0).ChartData.SeriesList(2).Y.Add(gfChartCopy.limit1)
        End If
    End Sub

    Protected Sub ChartDataSeriesElementChange(ByVal sName As String, ByVal index As Integer, ByVal xElement As Double, ByVal yElement As Double)
        With gfChartCopy.C1Chart1.ChartGroups.Group0.ChartData
            For i As Integer = 0 To .SeriesList.Count - 1
                If .SeriesList.Item(i).Label.Equals(sName) Then

                    If index < 0 Or index >= .SeriesList.Item(i).X.Length Then
                        .SeriesList.Item(i).X.Add(xElement)
                        .SeriesList.Item(i).Y.Add(yElement)
                    Else
                        .SeriesList.Item(i).X.Item(index) = xElement
                        .SeriesList.Item(i).Y.Item(index) = yElement
                    End If

                    Exit For
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Create new result table
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub InitTable()
        TestResultTable = New resultTable
    End Sub

    ''' <summary>
    ''' Add rows to the resultTable
    ''' </summary>
    ''' <param name="SArray"></param>
    ''' <remarks></remarks>
    Protected Sub AddTableRow(ByVal SArray As String())
        Me.TestResultTable.AddRow(SArray)
    End Sub

    ''' <summary>
    ''' Adds the header to the table
    ''' </summary>
    ''' <param name="SArray"></param>
    ''' <remarks></remarks>
    Protected Sub AddTableHeaderUnit(ByVal SArray As String())
        Me.TestResultTable.AddHeaderUnit(SArray)
    End Sub

    Protected Sub AddTableHeaderToLog()
        AddReportLogEntry(Me.TestResultTable.GetTableHeader(), False)
    End Sub

    ''' <summary>
    ''' Add row to result table and write to logfile
    ''' </summary>
    ''' <param name="SArray"></param>
    ''' <param name="DisplayInRed"></param>
    ''' <remarks></remarks>
    Protected Sub AddTableRowAndLog(ByVal SArray As String(), ByVal DisplayInRed As Boolean)
        AddReportLogEntry(TestResultTable.AddRowAndReturn(SArray), False, DisplayInRed)
    End Sub

    Protected Sub AddTableRowAndLog(ByVal SArray As String())
        AddReportLogEntry(TestResultTable.AddRowAndReturn(SArray), False)
    End Sub

    Protected Sub fnAddTableRowToReportLog(ByRef sarray As String())
        fnAddTableRowToReportLog(sarray, False)
    End Sub

    Protected Sub fnAddTableRowToReportLog(ByRef sarray As String(), ByVal addtoTable As Boolean)
        AddReportLogEntry(TestResultTable.fnFormartRowString(sarray, addtoTable), False)
    End Sub

    Protected Sub AddTableToReportLog()
        Dim s As String
        Dim h As String = TestResultTable.GetTableHeaderString

        'first line is header
        AddReportLogEntry(h & vbCrLf, False)
        For i As Int16 = 1 To TestResultTable.getCount - 1
            s = TestResultTable.RowToString(i)
            AddReportLogEntry(s, False)
        Next i

    End Sub


#End Region ' Methods used to support the ITestCase Inteface

#Region "Fields Exposed via the ITestCase Inteface"

    ''' <summary>
    '''  Returns the Needed parameter list.  Each Test Case fills it's own array with the information it
    ''' needs when dumping to the log file.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property ParameterList() As Parameter() Implements ITestCase.ParameterList
        Get
            Return Me.NeededParameters
        End Get
    End Property

    ''' <summary>
    ''' Array of sting identifying all custom parameters to be presented via the form
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CustomParameterTypes() As String() Implements ITestCase.CustomParameterTypes
        Get
            Return m_customParameterTypes
        End Get
    End Property

    ''' <summary>
    ''' Public access to the test case error variable.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TestCaseError() As String Implements ITestCase.TestCaseError
        Get
            Return Me.m_testCaseError
        End Get

        Set(ByVal Value As String)
            Me.m_testCaseError = Value
        End Set
    End Property

    ''' <summary>
    ''' Public access to the Test Case Name string variable.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TestCaseName() As String Implements ITestCase.TestCaseName
        Get
            Return Me.DisplayTestCaseName
        End Get
        Set(ByVal Value As String)
            Me.m_testCaseName = Value
        End Set
    End Property

    Public Property TestCaseFileName() As String Implements ITestCase.TestCaseFileName
        Get
            Return m_testCaseFileName
        End Get
        Set(ByVal Value As String)
            Me.m_testCaseFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Get / Set version
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TestCaseVersion() As String Implements ITestCase.TestCaseVersion
        Get
            Return Me.m_testCaseVersion
        End Get
        Set(ByVal Value As String)
            Me.m_testCaseVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the test definition information.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TestDefinition() As cTestDefinition Implements ITestCase.TestDefinition
        Get
            Return m_testDefinition
        End Get
        Set(ByVal Value As cTestDefinition)
            m_testDefinition = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the test case description information.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TestCaseDescription() As String Implements ITestCase.TestCaseDescription
        Get
            Return Me.m_testCaseDescription
        End Get
        Set(ByVal Value As String)
            Me.m_testCaseDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Public access to the test case verdict.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TestCaseVerdict() As bt_edr_base.Verdict Implements ITestCase.TestCaseVerdict
        Get
            Return m_testCaseVerdict
        End Get
        Set(ByVal Value As bt_edr_base.Verdict)
            m_testCaseVerdict = Value
        End Set
    End Property

    Public Sub CheckForEarlyAbort()

        If TestCaseVerdict = bt_edr_base.Verdict.FAIL And gbEarlyAborted Then
            Throw New EarlyExitException("Test Case is aborted because final verdict has been determined.")
        End If

    End Sub


    ''' <summary>
    ''' Define the current state - used to monitor when transitions take place.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_curState As eState = eState.UNKNOWN
    Private m_preSate As eState



    ''' <summary>
    ''' Public access to the test case instrument configuration information.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InstrumentConfiguration() As cInstrumentConfiguration Implements ITestCase.InstrumentConfiguration
        Get
            Return m_instrumentConfiguration
        End Get
        Set(ByVal Value As cInstrumentConfiguration)
            m_instrumentConfiguration = Value
        End Set
    End Property

    ''' <summary>
    ''' Public access to the Win32 window handle and dimensions of the window.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserInterface() As IUserInterface Implements ITestCase.UserInterface
        Get
            Return Me.m_userInterface
        End Get
        Set(ByVal Value As IUserInterface)
            Me.m_userInterface = Value
        End Set
    End Property


#End Region ' Fields Exposed via the ITestCase Interface

#Region "Methods Exposed via the ITestCase Inteface"

    ''' <summary>
    ''' Public access to the current state of the testcase.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentState() As eState Implements ITestCase.CurrentState
        Get
            Return m_curState
        End Get

        Set(ByVal newState As eState)
            If (m_curState <> newState) Then
                m_preSate = m_curState
                m_curState = newState
                RaiseEvent StateChanged(newState)
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a "main" thread in which TC is run....
    ''' </summary>
    ''' <remarks></remarks>
    Private startTestThread As Thread

    Public Sub RunTestCase() Implements ITestCase.RunTestCase

        startTestThread = New Thread(New ThreadStart(AddressOf Me.StartCurrentTestCase))
        startTestThread.SetApartmentState(ApartmentState.STA)
        startTestThread.IsBackground = True

        CurrentState = eState.RUNNING
        startTestThread.Start()
    End Sub

    ''' <summary>
    '''  Abort, Pause and Resume the execution of the testcase.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub PauseTestCase() Implements ITestCase.PauseTestCase
        startTestThread.Suspend()
        CurrentState = eState.PAUSED
    End Sub

    Public Sub AbortTestCase() Implements ITestCase.AbortTestCase
        Try
            startTestThread.Abort()
            startTestThread.Join(1000)
        Catch ex As Exception
            CurrentState = eState.STOPPED
        End Try

    End Sub

    Public Overridable Sub ResumeTestCase() Implements ITestCase.ResumeTestCase
        If (startTestThread.ThreadState And (ThreadState.Suspended Or ThreadState.SuspendRequested)) <> 0 Then
            startTestThread.Resume()
            CurrentState = eState.RUNNING
        Else
            MsgBox("cannot resume : Thread state: " & startTestThread.ThreadState.ToString(), MsgBoxStyle.SystemModal)
        End If
    End Sub


    Public Sub StartCurrentTestCase()
        ' Utility variables.
        Dim StartDateTime As DateTime
        Dim EndDateTime As DateTime
        Dim loopCounter As Integer = 1

        ' clear old contents; write Parameters file header
        Me.ParametersFile_Generate()

        Me.AddReportLogEntry("Test Started: " & Now.ToString("F", System.Globalization.DateTimeFormatInfo.InvariantInfo), True)
        Me.AddReportLogEntry(vbCrLf, False)

        ' determine start time
        StartDateTime = Now

        Try
            Do While currentTestStepIndex <= m_numberOfTestSteps
                If currentTestStepIndex = 0 Then

                End If
                If Not Me.DoTestStep(currentTestStepIndex) Then
                    Return
                End If
                If Not (m_Repeat) Then
                    currentTestStepIndex = currentTestStepIndex + 1
                End If
            Loop
        Catch ex As EarlyExitException
            Me.AddReportLogEntry(ex.Message, True)
            Return
        Catch ex As Threading.ThreadAbortException
            Me.AddDetailLogEntry(ex.ToString())
            TestCaseVerdict = bt_edr_base.Verdict.INCONCLUSIVE
            Return
        Catch ex As USBLicenseExeption
            Me.AddReportLogEntry(ex.Message, True)
            Me.AddReportLogEntry(vbNewLine & "If you want to upgrade your current license for Bluetooth RF Test Solution, Please contact TestSolutions@rftest-support.example.", False)
            TestCaseVerdict = bt_edr_base.Verdict.NOTApplicable
            Return
        Catch ex As CBTException
            Me.AddReportLogEntry(ex.Message, True)
            Me.AddDetailLogEntry(ex.ToString())
            TestCaseVerdict = bt_edr_base.Verdict.INCONCLUSIVE
            Return
        Catch ex As RFPath_Compensation_Exception
            Me.AddReportLogEntry(ex.Message, True)
            Me.AddDetailLogEntry(ex.ToString())
            TestCaseVerdict = bt_edr_base.Verdict.ERR
            Return
        Catch ex As EMMIException
            Me.AddReportLogEntry(ex.Message, True)
            Me.AddDetailLogEntry(ex.ToString())
            TestCaseVerdict = bt_edr_base.Verdict.ERR
            Return
        Catch ex As OUTException
            Me.AddReportLogEntry(ex.Message, True)
            Me.AddDetailLogEntry(ex.ToString())
            TestCaseVerdict = bt_edr_base.Verdict.ERR
            Return
        Catch ex As InstrumentsException
            Me.AddReportLogEntry(ex.Message, True)
            Me.AddDetailLogEntry("ERROR: Unexpected error occurred: " & ex.ToString())
            TestCaseVerdict = bt_edr_base.Verdict.ERR
            Me.TestCaseError = vbCrLf & "Loading instrument(s): failed --> Please check instrument configuration."
            Return
        Catch ex As USERCancelException
            Me.AddReportLogEntry(ex.Message, True)
            Me.AddDetailLogEntry(ex.ToString())
            TestCaseVerdict = bt_edr_base.Verdict.INCONCLUSIVE
            Return
        Catch ex As NotAppliccableException
            Me.AddReportLogEntry(ex.Message, True)
            Me.AddDetailLogEntry(ex.ToString())
            TestCaseVerdict = bt_edr_base.Verdict.NOTApplicable
            Return
        Catch wex As WupiEngine.WupiException
            Dim prodCodes As String = vbNewLine
            For Each lic As WupiEngine.License In wex.Lics
                prodCodes = prodCodes & lic.ProductCode.ToString() & vbNewLine
            Next

            Dim msg As String = "A current license for " & Me.DisplayTestCaseName _
                & " (" & Me.DisplayTestCaseDescription & ") could not be found." & vbNewLine _
                & "A license for this individual test case or the entire package is required. " & vbNewLine & vbNewLine _
                & "Please contact welreTo with the test case details and the following product codes: " & vbNewLine _
                & prodCodes

            Me.AddReportLogEntry(msg, True)

            ' Everything else can be treated as 'standard licensing exception
            Me.AddReportLogEntry(vbNewLine & wex.Message & vbNewLine, True)


            MessageBox.Show(msg, "Error - No valid license exists for " & Me.DisplayTestCaseName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            TestCaseVerdict = bt_edr_base.Verdict.ERR
            Return

        Catch ex As Exception
            If (ex.Message = "Nonexistent GPIB interface") Then
                Me.AddReportLogEntry(vbNewLine & "ERROR: GPIB interface in LorroTro Controller PC is: missing", True)
            ElseIf (ex.Message = "GPIB bus error") Then
                Me.AddReportLogEntry(vbNewLine & "ERROR: No equipment was found on the GPIB bus." & vbNewLine & "Please check GPIB connection to LorroTro Controller PC.", True)
            ElseIf ex.Message.ToLower().IndexOf("no listeners") >= 0 Then
                Me.AddReportLogEntry(vbNewLine & ex.Message & vbNewLine & "Check the instrument settings in " & gsInstrumentConfigurationPath & m_instrumentConfiguration.InstrumentConfigurationFileName, True)
            Else
                Me.AddReportLogEntry(vbNewLine & ex.Message, True)
            End If
            Me.AddDetailLogEntry(ex.ToString())
            TestCaseVerdict = bt_edr_base.Verdict.ERR
            Return

        Finally

            If loopCounter = 1 Then
                ' Add the final verdict to the hardcopy log file.
                Me.AddReportLogEntry(vbNewLine & "Final Verdict: " & GetVerdictString(TestCaseVerdict), True)
                ParametersFile_LogEntry("Final Verdict", GetVerdictString(TestCaseVerdict))
                loopCounter = 0
            Else
                AddReportLogEntry(vbNewLine & "Please Wait for the Test System to reset", True)
            End If

            Me.AddReportLogEntry(vbNewLine, False)
            Dim testEnded As Date = Now.ToString("F", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Me.AddReportLogEntry("Test Completed: " & testEnded & ".", True)
            ParametersFile_LogEntry("Test Completed", testEnded.ToString())
            Me.AddReportLogEntry(vbNewLine, False)

            ' determine test time
            Dim duration As Double
            EndDateTime = Now()
            Dim runTime As TimeSpan = EndDateTime.Subtract(StartDateTime)
            duration = runTime.TotalSeconds
            m_DurationSeconds = CInt(Math.Floor(duration))
            Me.AddReportLogEntry("Test's Duration: " & runTime.ToString("hh\:mm\:ss"), True)
            ParametersFile_LogEntry("Test's Duration", runTime.ToString("hh\:mm\:ss"))
            OnTestCaseEnd()

            CurrentState = eState.STOPPED


        End Try

    End Sub

    Public Overridable Sub OnTestCaseEnd()
        cHciCommandHelper.Uninitialize(True)
        cTwoWiresCommandHelper.Uninitialize()
    End Sub


    ''' <summary>
    ''' This call back allows the instruments to report back information to the log file.
    ''' </summary>
    ''' <param name="InfoString"></param>
    ''' <remarks></remarks>
    Public Sub Instrument_CommandDone(ByVal InfoString As String)
        Me.AddDetailLogEntry(InfoString)
    End Sub


    ''' <summary>
    ''' This call back allows the instruments to report errors back to the log file and aborts the test case.
    ''' </summary>
    ''' <param name="ErrorString"></param>
    ''' <remarks></remarks>
    Public Sub Instrument_ErrorOccurred(ByVal ErrorString As String)
        Me.AddReportLogEntry(ErrorString, True)
        AppendErrorToLogFile(ErrorString)
        Me.AbortTestCase()
    End Sub

    ''' <summary>
    ''' Returns the string for the verdict.
    ''' </summary>
    ''' <param name="vd">Bt_edr_base.verdict</param>
    ''' <returns>String with value of Final verdict</returns>
    ''' <remarks></remarks>
    Public Function GetVerdictString(ByVal vd As bt_edr_base.Verdict) As String
        If vd = bt_edr_base.Verdict.ERR Then
            Return "ERROR"
        ElseIf vd = bt_edr_base.Verdict.NOTApplicable Then
            Return "Not Applicable"
        Else
            Return vd.ToString()
        End If

    End Function

#Region "f_nParameter_to_string"


    ''' <summary>
    ''' This method transforms the value for the Hopping to the String On/Off
    ''' </summary>
    ''' <param name="hopping">Boolean value</param>
    ''' <returns>On if the value is True, otherwise Off</returns>
    ''' <remarks></remarks>
    Public Function fnHoppingToString(ByVal hopping As Boolean) As String
        Dim myHopping As String = "Off"
        If hopping = True Then
            myHopping = "On"
        End If
        Return myHopping
    End Function

    ''' <summary>
    ''' Returns a string representation of the <see cref="SpectrumAnalyzerDetector"/> enumeration value.
    ''' </summary>
    Public Function fnParameter_Enum_to_string(ByVal SA_Detector As SpectrumAnalyzerDetector) As String
        fnParameter_Enum_to_string = ""
        Select Case SA_Detector
            Case SpectrumAnalyzerDetector.AUTO_PEAK
                fnParameter_Enum_to_string = "Auto Peak"
            Case SpectrumAnalyzerDetector.AVERAGE
                fnParameter_Enum_to_string = "Average"
            Case SpectrumAnalyzerDetector.MAX_PEAK
                fnParameter_Enum_to_string = "Max. Peak"
            Case SpectrumAnalyzerDetector.MIN_PEAK
                fnParameter_Enum_to_string = "Min. Peak"
            Case SpectrumAnalyzerDetector.QUASI_PEAK
                fnParameter_Enum_to_string = "QPK"
            Case SpectrumAnalyzerDetector.RMS
                fnParameter_Enum_to_string = "RMS"
            Case SpectrumAnalyzerDetector.SAMPLE
                fnParameter_Enum_to_string = "Sample"
            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Returns a string representation of the <see cref="bt_edr_base.LoopbackMode"/> enumeration value.
    ''' </summary>
    Public Function fnParameter_Enum_to_string(ByVal TestMode As bt_edr_base.LoopbackMode) As String
        fnParameter_Enum_to_string = ""
        Select Case TestMode
            Case bt_edr_base.LoopbackMode.Direct_RX_Mode
                fnParameter_Enum_to_string = "Direct RX Mode"
            Case bt_edr_base.LoopbackMode.Direct_TX_Mode
                fnParameter_Enum_to_string = "Direct TX Mode"
            Case bt_edr_base.LoopbackMode.Loopback
                fnParameter_Enum_to_string = "Loopback"
            Case bt_edr_base.LoopbackMode.TxMode
                fnParameter_Enum_to_string = "TX Mode"
            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Returns a string representation of the <see cref="bt_edr_base.PowerLevel"/> enumeration value.
    ''' </summary>
    Public Function fnParameter_Enum_to_string(ByVal PowerLevel As bt_edr_base.PowerLevel) As String

        fnParameter_Enum_to_string = ""

        Select Case PowerLevel
            Case bt_edr_base.PowerLevel.Max_Power
                fnParameter_Enum_to_string = "Max. Power"
            Case bt_edr_base.PowerLevel.Min_Power
                fnParameter_Enum_to_string = "Min. Power"
            Case bt_edr_base.PowerLevel.Default_Power
                fnParameter_Enum_to_string = "Default Power"
            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Returns a string representation of the <see cref="bt_edr_base.PacketType"/> enumeration value.
    ''' </summary>
    Public Function fnParameter_Enum_to_string(ByVal PacketType As bt_edr_base.PacketType) As String

        fnParameter_Enum_to_string = ""
        Select Case PacketType
            Case bt_edr_base.PacketType.DH1
                fnParameter_Enum_to_string = "DH1"
            Case bt_edr_base.PacketType.DH3
                fnParameter_Enum_to_string = "DH3"
            Case bt_edr_base.PacketType.DH5
                fnParameter_Enum_to_string = "DH5"
            Case bt_edr_base.PacketType.THREE_DH1
                fnParameter_Enum_to_string = "3-DH1"
            Case bt_edr_base.PacketType.THREE_DH3
                fnParameter_Enum_to_string = "3-DH3"
            Case bt_edr_base.PacketType.THREE_DH5
                fnParameter_Enum_to_string = "3-DH5"
            Case bt_edr_base.PacketType.TWO_DH1
                fnParameter_Enum_to_string = "2-DH1"
            Case bt_edr_base.PacketType.TWO_DH3
                fnParameter_Enum_to_string = "2-DH3"
            Case bt_edr_base.PacketType.TWO_DH5
                fnParameter_Enum_to_string = "2-DH5"
            Case bt_edr_base.PacketType.LE_Test
                fnParameter_Enum_to_string = "LE 1Mbps"
            Case bt_edr_base.PacketType.LE_2Mbps
                fnParameter_Enum_to_string = "LE 2Mbps"
            Case bt_edr_base.PacketType.LE_LR
                fnParameter_Enum_to_string = "LE LR"
            Case bt_edr_base.PacketType.NULL
                fnParameter_Enum_to_string = "Null"
            Case Else

        End Select
    End Function

    ''' <summary>
    ''' Returns a string representation of the <see cref="bt_edr_base.LECoded"/> enumeration value.
    ''' </summary>
    Public Function fnParameter_Enum_to_string(ByVal LECode As bt_edr_base.LECoded) As String

        fnParameter_Enum_to_string = ""
        Select Case LECode
            Case bt_edr_base.LECoded.None
                fnParameter_Enum_to_string = "None"
            Case bt_edr_base.LECoded.STwo
                fnParameter_Enum_to_string = "S=2"
            Case bt_edr_base.LECoded.SEight
                fnParameter_Enum_to_string = "S=8"
            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Returns a string representation of the <see cref="bt_edr_base.WhiteningMode"/> enumeration value.
    ''' </summary>
    Public Function fnParameter_Enum_to_string(ByVal WhiteningMode As bt_edr_base.WhiteningMode) As String
        fnParameter_Enum_to_string = ""
        Select Case WhiteningMode
            Case bt_edr_base.WhiteningMode._Off
                fnParameter_Enum_to_string = "Off"
            Case bt_edr_base.WhiteningMode._On
                fnParameter_Enum_to_string = "On"
            Case Else

        End Select
    End Function

    ''' <summary>
    ''' Returns a string representation of the <see cref="TraceMode"/> enumeration value.
    ''' </summary>
    Public Function fnParameter_Enum_to_string(ByVal SA_TraceMode As TraceMode) As String
        fnParameter_Enum_to_string = ""
        Select Case SA_TraceMode
            Case TraceMode.tmBLANK
                fnParameter_Enum_to_string = "Blank"
            Case TraceMode.tmAVERAGE
                fnParameter_Enum_to_string = "Average"
            Case TraceMode.tmCLEARWRITE
                fnParameter_Enum_to_string = "Clear/Write"
            Case TraceMode.tmMINHOLD
                fnParameter_Enum_to_string = "Min. Hold"
            Case TraceMode.tmMAXHOLD
                fnParameter_Enum_to_string = "Max. Hold"
            Case TraceMode.tmVIEW
                fnParameter_Enum_to_string = "View"
            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Returns a string representation of the <see cref="SaTriggerType"/> enumeration value.
    ''' </summary>
    Public Function fnParameter_Enum_to_string(ByVal SA_Trigger As SaTriggerType) As String

        fnParameter_Enum_to_string = ""
        Select Case SA_Trigger
            Case SaTriggerType.ttEXTERNAL
                fnParameter_Enum_to_string = "External"
            Case SaTriggerType.ttFREE_RUN
                fnParameter_Enum_to_string = "Free run"
            Case SaTriggerType.ttVIDEO
                fnParameter_Enum_to_string = "Video"
            Case Else

        End Select
    End Function

    ''' <summary>
    ''' Returns a string representation of the <see cref="Payload"/> enumeration value.
    ''' </summary>
    Public Function fnParameter_Enum_to_string(ByVal payloadPattern As Payload) As String

        fnParameter_Enum_to_string = ""
        Select Case payloadPattern
            Case Payload.ALLONE
                fnParameter_Enum_to_string = "All One"
            Case Payload.ALLZERO
                fnParameter_Enum_to_string = "All Zero"
            Case Payload.FOURONES_FOURZEROS
                fnParameter_Enum_to_string = "11110000"
            Case Payload.ONEZERO_ONEZERO
                fnParameter_Enum_to_string = "10101010"
            Case Payload.PRBS9
                fnParameter_Enum_to_string = "PRBS9"
            Case Payload.PRBS15
                fnParameter_Enum_to_string = "PRBS15"
            Case Payload.DEFAULTPAYLOAD
                fnParameter_Enum_to_string = "Default"
            Case Else

        End Select

    End Function

#End Region

    Public Function CloseInstruments(ByRef ErrorString As String, ByRef SA As ISignalAnalyzer, ByRef SG1 As ISignalGenerator, ByRef AT As IStepAttenuator, ByRef BT As IBluetoothTester, ByRef SU As ISwitchUnit) As Boolean
        Return CloseInstruments(ErrorString, SA, SG1, AT, BT, SU, Nothing)
    End Function

    Public Function CloseInstruments(ByRef ErrorString As String, ByRef SA As ISignalAnalyzer, ByRef SG1 As ISignalGenerator, ByRef AT As IStepAttenuator, ByRef BT As IBluetoothTester, ByRef SU As ISwitchUnit, ByRef SG2 As ISignalGenerator) As Boolean
        Return CloseInstruments(ErrorString, SA, SG1, AT, BT, SU, SG2, Nothing)
    End Function

    Public Function CloseInstruments(ByRef ErrorString As String, ByRef SA As ISignalAnalyzer, ByRef SG1 As ISignalGenerator, ByRef AT As IStepAttenuator, ByRef BT As IBluetoothTester, ByRef SU As ISwitchUnit, ByRef SG2 As ISignalGenerator, ByRef PM As IPowerMeter) As Boolean
        Try
            If Not (SA Is Nothing) Then
                RemoveHandler SA.CommandDone, AddressOf Me.Instrument_CommandDone
                RemoveHandler SA.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                SA.Close()
            End If

            If Not (BT Is Nothing) Then
                RemoveHandler BT.CommandDone, AddressOf Me.Instrument_CommandDone
                RemoveHandler BT.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                BT.Close()
            End If

            If Not (SG1 Is Nothing) Then
                RemoveHandler SG1.CommandDone, AddressOf Me.Instrument_CommandDone
                RemoveHandler SG1.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                SG1.RfOn = False
                SG1.DMSwitchOn(False)
                SG1.Close()
            End If

            If Not (SG2 Is Nothing) Then
                RemoveHandler SG2.CommandDone, AddressOf Me.Instrument_CommandDone
                RemoveHandler SG2.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                SG2.RfOn = False
                SG2.DMSwitchOn(False)
                SG2.Close()
            End If

            If Not (AT Is Nothing) Then
                RemoveHandler AT.CommandDone, AddressOf Me.Instrument_CommandDone
                RemoveHandler AT.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                AT.Close()
            End If

            If Not (SU Is Nothing) Then
                RemoveHandler SU.CommandDone, AddressOf Me.Instrument_CommandDone
                RemoveHandler SU.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                SU.Close()
            End If


            If Not (PM Is Nothing) Then
                RemoveHandler PM.CommandDone, AddressOf Me.Instrument_CommandDone
                RemoveHandler PM.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                PM.Close()
            End If

        Catch ex As Exception
            ErrorString = ex.ToString
            Return False
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Loads the instruments.If you want some of them to not be loaded, then please pass their
    ''' reference to the function as NOTHING. This will make sure that they won't be loaded.
    ''' </summary>
    Public Function LoadTestInstruments(ByRef InstrumentConfiguration As cInstrumentConfiguration, ByRef ErrorMessage As String, ByRef SA As ISignalAnalyzer, ByRef SG1 As ISignalGenerator, ByRef BT As IBluetoothTester, ByRef SU As ISwitchUnit, ByRef PM As IPowerMeter, ByRef SGH As ISignalGenerator) As Boolean
        Return Me.LoadTestInstruments(InstrumentConfiguration, ErrorMessage, SA, SG1, BT, SU, PM, SGH, LOAD_ALL)
    End Function

    Public Function LoadTestInstruments(ByRef InstrumentConfiguration As cInstrumentConfiguration, ByRef ErrorMessage As String, ByRef SA As ISignalAnalyzer, ByRef SG1 As ISignalGenerator, ByRef BT As IBluetoothTester, ByRef SU As ISwitchUnit, ByRef PM As IPowerMeter, ByRef SGH As ISignalGenerator, ByVal InstrumentFlag As Integer) As Boolean
        ' Utility variables.

        Dim InstrumentDescriptor As String

        ' load instruments
        If Not InstrumentConfiguration.Instruments(1).InstrumentDllFile Is Nothing Then
            For j As Short = 0 To InstrumentConfiguration.Instruments.Length - 1
                'Reset Error String if Load from 2nd time. InstrumentDescriptor contains Error String in case of Error
                If (ErrorMessage = "No Error.") Then ErrorMessage = ""

                ' Set key first
                InstrumentDescriptor = InstrumentConfiguration.Instruments(j).InstrumentName

                ' Choose the correct case for the instrument we are going to load.
                Select Case InstrumentDescriptor
                    ' Bluetooth tester.
                    Case InstrumentShortType.BT.ToString()
                        If (InstrumentFlag And LOAD_BT) Then
                            Dim bDone As Boolean
                            If gbSkipCBTReset AndAlso m_LastBT IsNot Nothing Then bDone = True Else bDone = False
                            If (Not bDone) OrElse (Not m_LastBT.CheckConnectStatus) Then
                                If Not Me.LoadInstrument(InstrumentType.itBLUETOOTH_TESTER, InstrumentShortType.BT, BT, j) Then
                                    Me.AddReportLogEntry(vbCr & "BT: ERROR: Initialization of Bluetooth Tester: failed", True)
                                    If (MsgBox("BT: ERROR: Initialization of Bluetooth Tester: failed" & vbNewLine & "Continue loading instruments?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.SystemModal, MsgBoxStyle), gsPopupTitle) = MsgBoxResult.Cancel) Then
                                        Return False
                                    Else
                                        Return True
                                    End If
                                Else
                                    If (Not BT Is Nothing) Then
                                        AddHandler BT.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                                        AddHandler BT.CommandDone, AddressOf Me.Instrument_CommandDone
                                    End If
                                End If
                            Else
                                ' Reuse last instrument
                                BT = DirectCast(m_LastBT, IBluetoothTester)
                                If (Not BT Is Nothing) Then
                                    AddHandler BT.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                                    AddHandler BT.CommandDone, AddressOf Me.Instrument_CommandDone
                                End If
                                Me.AddReportLogEntry("Initialization of " & InstrumentNames(InstrumentType.itBLUETOOTH_TESTER) & " (" & CType(BT, IInstrumentBase).DeviceName & "): Skipped.", True)

                            End If
                        End If

                    ' Spectrum analyzer.
                    Case InstrumentShortType.SA.ToString()
                        If (InstrumentFlag And LOAD_SA) Then
                            If Not Me.LoadInstrument(InstrumentType.itSIGNAL_ANALYZER, InstrumentShortType.SA, SA, j) Then
                                Me.AddReportLogEntry(vbCr & "SA: ERROR: Initialization of signal analyzer: failed", True)
                                If (MsgBox("SA: ERROR: Initialization of signal analyzer: failed" & vbNewLine & "Continue loading instruments?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.SystemModal, MsgBoxStyle), gsPopupTitle) = MsgBoxResult.Cancel) Then
                                    Return False
                                End If
                            End If

                            If Not (SA Is Nothing) Then
                                AddHandler SA.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                            End If
                        End If

                    ' Signal generator.
                    Case InstrumentShortType.SG_L.ToString()
                        If (InstrumentFlag And LOAD_SG) Then
                            If Not Me.LoadInstrument(InstrumentType.itSIGNAL_GENERATOR, InstrumentShortType.SG_L, SG1, j) Then
                                Me.AddReportLogEntry(vbCr & "ERROR: Initialization of signal generator: failed", True)
                                If (MsgBox("ERROR: Initialization of signal generator: failed" & vbNewLine & "Continue loading instruments?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.SystemModal, MsgBoxStyle), gsPopupTitle) = MsgBoxResult.Cancel) Then
                                    Return False
                                End If
                            End If

                            If Not (SG1 Is Nothing) Then
                                AddHandler SG1.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                                AddHandler SG1.CommandDone, AddressOf Me.Instrument_CommandDone
                            End If

                        End If

                    Case InstrumentShortType.SG_H.ToString()
                        If (InstrumentFlag And LOAD_SGH) Then
                            If Not Me.LoadInstrument(InstrumentType.itSIGNAL_GENERATOR, InstrumentShortType.SG_H, SGH, j) Then
                                Me.AddReportLogEntry(vbCr & "ERROR: Initialization of signal generator: failed", True)
                                If (MsgBox("ERROR: Initialization of signal generator: failed" & vbNewLine & "Continue loading instruments?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.SystemModal, MsgBoxStyle), gsPopupTitle) = MsgBoxResult.Cancel) Then
                                    Return False
                                End If
                            Else
                                AddHandler SGH.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                                AddHandler SGH.CommandDone, AddressOf Me.Instrument_CommandDone
                            End If

                        End If

                    ' Switching unit.
                    Case InstrumentShortType.SU.ToString()
                        If (InstrumentFlag And LOAD_SU) Then
                            If Not gbSkipSUReset Then
                                If Not Me.LoadInstrument(InstrumentType.itSWITCH_UNIT, InstrumentShortType.SU, SU, j) Then
                                    Me.AddReportLogEntry(vbCr & "SU: ERROR: Initialization of Switching Unit: failed", True)
                                    If (MsgBox("SU: ERROR: Initialization of Switching Unit: failed" & vbNewLine & "Continue loading instruments?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.SystemModal, MsgBoxStyle), gsPopupTitle) = MsgBoxResult.Cancel) Then
                                        Return False
                                    End If
                                End If

                                If Not (SU Is Nothing) Then
                                    AddHandler SU.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                                    AddHandler SU.CommandDone, AddressOf Me.Instrument_CommandDone
                                End If
                            Else
                                SU = DirectCast(m_LastSU, ISwitchUnit)
                                If (Not SU Is Nothing) Then
                                    AddHandler SU.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                                    AddHandler SU.CommandDone, AddressOf Me.Instrument_CommandDone
                                End If
                            End If

                        End If

                    ' Power meter.
                    Case InstrumentShortType.PM.ToString()
                        If (InstrumentFlag And LOAD_PM) Then
                            If Me.LoadInstrument(InstrumentType.itPOWER_METER, InstrumentShortType.PM, PM, j) Then

                                AddHandler PM.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                                AddHandler PM.CommandDone, AddressOf Me.Instrument_CommandDone
                            Else
                                Me.AddReportLogEntry(vbCr & "PM: ERROR: Initialization of Power Meter: failed", True)
                                If (MsgBox("PM: ERROR: Initialization of Power Meter: failed" & vbNewLine & "Continue loading instruments?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.SystemModal, MsgBoxStyle), gsPopupTitle) = MsgBoxResult.Cancel) Then
                                    Return False
                                Else
                                    Return True
                                End If
                            End If

                        End If

                End Select
            Next
        Else
            Throw New Exception("ERROR: Loading instrument configuration: failed")
        End If

        Return True

    End Function


    ''' <summary>
    ''' TCBase.LoadInstrument
    ''' </summary>
    ''' <param name="Instrumenttype"></param>
    ''' <param name="InstrumentName"></param>
    ''' <param name="TheInstrument"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadInstrument(ByVal Instrumenttype As InstrumentType, ByVal InstrumentName As InstrumentShortType, ByRef TheInstrument As IInstrumentBase) As Boolean
        Return Me.LoadInstrument(Instrumenttype, InstrumentName, TheInstrument, 1)
    End Function

    Public Function LoadInstrument(ByVal Instrumenttype As InstrumentType, ByVal InstrumentName As InstrumentShortType, ByRef TheInstrument As IInstrumentBase, ByVal index As Integer) As Boolean
        Dim instrumentIndex As Integer = -1
        If Not m_LastInstruments Is Nothing Then
            Me.AddDetailLogEntry("Step 0.1: InstrumentsLength: " & CStr(m_instrumentConfiguration.Instruments.Length))
            Me.AddDetailLogEntry(" m_LastInstruments:" & CStr(m_LastInstruments.Length))
        Else
            Me.AddDetailLogEntry("Step 0.1: m_LastInstruments is nothing")
        End If

        If (m_LastInstruments Is Nothing) OrElse m_instrumentConfiguration.Instruments.Length <> m_LastInstruments.Length Then
            Me.AddDetailLogEntry("Step 0.1a: m_LastInstruments ReDim")
            ReDim m_LastInstruments(m_instrumentConfiguration.Instruments.Length - 1)
            ReDim m_LastBT_FileName(m_instrumentConfiguration.Instruments.Length - 1)
            ReDim m_LastBT_ConnectionString(m_instrumentConfiguration.Instruments.Length - 1)
        End If

        For k As Integer = index To Me.m_instrumentConfiguration.Instruments.Length - 1
            Dim inst As Instrument = m_instrumentConfiguration.Instruments(k)
            If inst.InstrumentName Is Nothing Then
                Return False
            End If

            If inst.InstrumentName = InstrumentName.ToString() Then
                If m_testCaseName <> "Set OUT parameters" Then
                    Me.AddDetailLogEntry("Identified " & InstrumentNames(Instrumenttype))
                End If

                Try
                    Dim genericConfigurationString As String = ""

                    If inst.InstrumentIOConfiguration = InstrumentIOConfigurationTypes.GPIB Then
                        genericConfigurationString = inst.InstrumentGPIBConfiguration
                    ElseIf (inst.InstrumentIOConfiguration = InstrumentIOConfigurationTypes.TCPIP) Then
                        genericConfigurationString = inst.InstrumentTCPIPConfiguration
                    End If

                    If (m_LastInstruments Is Nothing) Then
                        Me.AddDetailLogEntry("Step 0.2: m_LastInstruments is nothing")
                    End If

                    If m_LastBT_FileName Is Nothing Then
                        Me.AddDetailLogEntry("Step 0.2: m_LastBT_FileName is nothing")
                    End If
                    If m_LastBT_ConnectionString Is Nothing Then
                        Me.AddDetailLogEntry("Step 0.2: m_LastBT_ConnectionString is nothing")
                    End If

                    If InstrumentName = InstrumentShortType.SG_L AndAlso instrumentIndex > -1 Then
                        If inst.InstrumentDllFile.Equals(m_LastBT_FileName(instrumentIndex)) And inst.InstrumentIOConfiguration = CType(m_LastInstruments(instrumentIndex), Instrument).InstrumentIOConfiguration And genericConfigurationString.Equals(m_LastBT_ConnectionString(instrumentIndex)) Then
                            Me.AddDetailLogEntry("Identified Step 2.1A: SG_L Matches to BT. Set to BT instrument")
                            TheInstrument = DirectCast(m_LastInstruments(instrumentIndex), IInstrumentBase)
                            GoTo ConfigureInstrument
                        End If
                    End If

                    If gbBTTCPIP_KeepConnectionOpen AndAlso (inst.InstrumentDllFile.Equals(m_LastBT_FileName(k)) And inst.InstrumentIOConfiguration = InstrumentIOConfigurationTypes.TCPIP And genericConfigurationString.Equals(m_LastBT_ConnectionString(k))) Then
                        If InstrumentName = InstrumentShortType.BT Or InstrumentName = InstrumentShortType.SA Or InstrumentName = InstrumentShortType.SU Or InstrumentName = InstrumentShortType.SG_L Or InstrumentName = InstrumentShortType.SG_H Or InstrumentName = InstrumentShortType.PM Then
                            Me.AddDetailLogEntry("Identified Step 2.1: TCPIP Connection Open - Use Previous Instance")
                            TheInstrument = DirectCast(m_LastInstruments(k), IInstrumentBase)
                        End If
                    Else
                        Me.AddDetailLogEntry("Step 0.2: TCPIP Keep Connection Check - gbBTTCPIP_KeepConnectionOpen: " & CStr(gbBTTCPIP_KeepConnectionOpen) & vbNewLine &
                                    " ;inst.InstrumentDllFile:" & inst.InstrumentDllFile & " ;m_LastBT_FileName(x):" & m_LastBT_FileName(k) & vbNewLine &
                                    " ;inst.InstrumentIOConfiguration:" & inst.InstrumentIOConfiguration.ToString("g") & vbNewLine &
                                    " ;InstrumentGenericConfigurationString:" & genericConfigurationString & " ;m_LastBT_ConnectionString(x):" & m_LastBT_ConnectionString(k))

                        Dim myAssembly As System.Reflection.Assembly
                        myAssembly = Reflection.Assembly.LoadFrom(gsTestInstrumentPath & inst.InstrumentDllFile)
                        Me.AddDetailLogEntry("Identified Step 2: Load from " & gsTestInstrumentPath & inst.InstrumentDllFile)

                        Me.AddDetailLogEntry("Identified Step 3: Create Instance")
                        TheInstrument = DirectCast(New cInterfaceLoader().loadInterfacebyDllFileName(gsTestInstrumentPath & inst.InstrumentDllFile, InstrumentInterfaces(Instrumenttype)), IInstrumentBase)
                    End If

ConfigureInstrument:
                    Me.AddDetailLogEntry("Identified Step 4: Set Configuration & Name")

                    TheInstrument.Configuration(inst.InstrumentRFPortConfiguration, inst.InstrumentIOConfiguration, genericConfigurationString)

                    'don't let dev with simulation license access hard inst.
                    If Not (TheInstrument.Simulated()) Then
                        If mi_USB_KEY_TYPE = bt_edr_base.USB_KEY_BT_SIM Then
                            Throw New USBLicenseExeption("Your license only supports simulated test equipments.")
                        End If
                    End If

                    ' Initialize it
                    Me.AddDetailLogEntry("Identified Step 7: BT Dongle")
                    If TheInstrument.Initialize() Then
                        Dim deviceName As String
                        If (m_testCaseName <> "Set OUT parameters") Then
                            deviceName = TheInstrument.DeviceName
                            ' Check for initialization.
                            Me.AddReportLogEntry("Initialization of " & InstrumentNames(Instrumenttype) & " (" & deviceName & "): OK.", True)
                        End If

                        Select Case InstrumentName
                            Case InstrumentShortType.BT
                                m_LastBT = TheInstrument
                                instrumentIndex = k
                            Case InstrumentShortType.SU
                                m_LastSU = TheInstrument
                        End Select

                        m_LastInstruments(k) = TheInstrument
                        m_LastBT_FileName(k) = inst.InstrumentDllFile
                        m_LastBT_ConnectionString(k) = genericConfigurationString
                    Else
                        Return False
                    End If

                Catch e As Exception
                    Me.AddReportLogEntry(e.Message, False)
                    Me.AddDetailLogEntry("Error during LoadInstrument: " + e.Message)
                    Me.AddDetailLogEntry("Step E2: ReDim Instrument Lists")
                    ReDim m_LastInstruments(m_instrumentConfiguration.Instruments.Length - 1)
                    ReDim m_LastBT_FileName(m_instrumentConfiguration.Instruments.Length - 1)
                    ReDim m_LastBT_ConnectionString(m_instrumentConfiguration.Instruments.Length - 1)
                    Return False
                End Try

                Return True
            End If
        Next

        'Not Found
        Return False
    End Function


    Public Function LoadPowerSupply(ByRef InstrumentConfiguration As cInstrumentConfiguration, ByRef ErrorMessage As String, ByRef PS As IPowerSupply) As Boolean

        If Not InstrumentConfiguration.Instruments(1).InstrumentDllFile Is Nothing Then
            For i As Short = 0 To InstrumentConfiguration.Instruments.Length - 1
                If InstrumentConfiguration.Instruments(i).InstrumentName = InstrumentShortType.PS.ToString() Then
                    If Me.LoadInstrument(InstrumentType.itPOWER_SUPPLY, InstrumentShortType.PS, PS, i) Then
                        AddHandler PS.ErrorOccurred, AddressOf Me.Instrument_ErrorOccurred
                        AddHandler PS.CommandDone, AddressOf Me.Instrument_CommandDone
                        Return True
                    Else
                        ErrorMessage = ErrorMessage + vbCr & "ERROR: Initialization of Power Supply: Failed"
                        Return False
                    End If
                End If
            Next
        Else
            Throw New Exception("ERROR: Loading instrument configuration: failed")
        End If

        Return False
    End Function


    Public Function fnGetLoss_OUT_SA(ByVal rfpcData As cRFPath_Compensation_Controller, ByVal dTXFr As Double) As Double
        Return fnGetLoss_OUT_SA(rfpcData, dTXFr, 0)
    End Function

    Public Function fnGetLoss_OUT_SA(ByVal rfpcData As cRFPath_Compensation_Controller, ByVal dTXFr As Double, ByVal AdditionalLoss As Double) As Double
        Dim errorString As String = ""
        Dim dLoss As Double

        If Not rfpcData.GetCurrentData(RFPath.OUT_SA, dTXFr, dLoss, errorString) Then
            Throw New InstrumentsException(errorString)
        End If

        dLoss = Math.Abs(dLoss) + Math.Abs(AdditionalLoss)

        Return dLoss
    End Function

    Public Function fnGetLoss_SG_LOW_DIRECT_OUT(ByVal rfpcData As cRFPath_Compensation_Controller, ByVal dTXFr As Double) As Double
        Return fnGetLoss_SG_LOW_DIRECT_OUT(rfpcData, dTXFr, 0)
    End Function

    Public Function fnGetLoss_SG_LOW_DIRECT_OUT(ByVal rfpcData As cRFPath_Compensation_Controller, ByVal dTXFr As Double, ByVal AdditionalLoss As Double) As Double

        Dim errorString As String = ""
        Dim dLoss As Double

        If Not rfpcData.GetCurrentData(RFPath.SG_LOW_COMBINE_OUT, dTXFr, dLoss, errorString) Then
            Throw New InstrumentsException(errorString)
        End If

        dLoss = Math.Abs(dLoss) + Math.Abs(AdditionalLoss)

        Return dLoss

    End Function

    Public Function CalculateUnmodulatedPart(ByVal SA As ISignalAnalyzer, ByVal PacketType As bt_edr_base.PacketType, ByVal TX_freq As Integer) As Double

        Dim UnmodulatedpartLength As Double
        Dim UnmodulatedpartLength_LE As Double

        If SA.Simulated Then
            UnmodulatedpartLength = 0
            UnmodulatedpartLength_LE = 0
            Me.AddReportLogEntry("WARNING: Calculation of unmodulated part length will be skipped in Simulation Mode." + vbNewLine, True)
        Else

            ' Use the stored unmodulated part length of the OUT if it exists,
            '    otherwise calculate it and add it back to the XML.
            Dim tempOUT As edr_out_parameters = Nothing
            Dim tempOUTDirectory As String = ute.gsOutputPath + ute.gsOutCode + ute.gsOutSample
            Dim tempOUTFile As String = tempOUTDirectory + "\" & ute.gsOutCode & ute.gsOutSample & ".xml"
            If File.Exists(tempOUTFile) Then
                tempOUT = DirectCast(ute.LoadConfigurationFromXml(tempOUTFile, GetType(edr_out_parameters)), edr_out_parameters)

                ' BR/EDR packets use the BR/EDR value, LE packets the LE value.
                If (PacketType <> bt_edr_base.PacketType.LE_Test) And (tempOUT.OutUnModulatedPart <> 0) Then
                    UnmodulatedpartLength = tempOUT.OutUnModulatedPart
                    Return UnmodulatedpartLength
                ElseIf ((PacketType = bt_edr_base.PacketType.LE_Test) And ((tempOUT.OutUnModulatedPart_LE <> 0))) Then
                    UnmodulatedpartLength_LE = tempOUT.OutUnModulatedPart_LE
                    Return UnmodulatedpartLength_LE
                End If
            End If

            Select Case PacketType
                Case bt_edr_base.PacketType.DH1, bt_edr_base.PacketType.DH3, bt_edr_base.PacketType.DH5
                    UnmodulatedpartLength = CalculateUnmodulatedPart_BR(SA, PacketType, TX_freq, tempOUT.OutPowerClass, ute.ByteArrayToString(tempOUT.MasterBdAddress))
                Case bt_edr_base.PacketType.TWO_DH1, bt_edr_base.PacketType.TWO_DH3, bt_edr_base.PacketType.TWO_DH5
                    'DQPSK Modulation
                    UnmodulatedpartLength = CalculateUnmodulatedPart_EDR(SA, PacketType, tempOUT.OutPowerClass, TX_freq, "pi/4-DQPSK")
                Case bt_edr_base.PacketType.THREE_DH1, bt_edr_base.PacketType.THREE_DH3, bt_edr_base.PacketType.THREE_DH5
                    '8DPSK Modulation
                    UnmodulatedpartLength = CalculateUnmodulatedPart_EDR(SA, PacketType, tempOUT.OutPowerClass, TX_freq, "8DPSK     ")
                Case bt_edr_base.PacketType.LE_Test
                    UnmodulatedpartLength_LE = CalculateUnmodulatedPart_BLE(SA, PacketType, TX_freq, tempOUT.OutPowerClass)
            End Select

            ' Update the OUT parameters if needed.
            If PacketType = bt_edr_base.PacketType.LE_Test Then
                tempOUT.OutUnModulatedPart_LE = UnmodulatedpartLength_LE
            Else
                tempOUT.OutUnModulatedPart = UnmodulatedpartLength
            End If

            ute.WriteConfigurationToXml(tempOUTFile, tempOUT)
        End If
        If PacketType = bt_edr_base.PacketType.LE_Test Then
            Return UnmodulatedpartLength_LE
        Else
            Return UnmodulatedpartLength
        End If

    End Function

    ''' <summary>
    ''' It will be the responsibility of the calling function
    ''' to ensure that the SA is set to the appropriate frequency and span, etc.
    ''' automation lable: Detect Center frequency
    ''' </summary>
    ''' <param name="PacketType"></param>
    ''' <param name="TX_freq"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalculateUnmodulatedPart_BR(ByVal SA As ISignalAnalyzer, ByVal PacketType As bt_edr_base.PacketType, ByVal TX_freq As Integer, ByVal iPowerClass As Integer, ByVal MasterBdAddress As String) As Double
        Dim errorString As String = " "
        Dim TX_IQ_ARRAY(40809), u_TX_ARRAY(40809) As Single
        Dim magnitude_ARRAY(40809), amplitude_ARRAY(40809), phase_ARRAY(40809) As Single
        Dim sync_phase_ARRAY(40808), zero_crossing_ARRAY(40808) As Single
        Dim pkt_location_ARRAY(0) As Integer
        Dim pkt_start_time_index_union_ARRAY(0) As Integer
        Dim TX_CAPTURE_TIME_INTERNAL, SAMPLING_TIME_INTERNAL As Double    ' in sec.
        Dim samples_per_us_INTERNAL As Integer
        Dim nStore_For_Reset_Detect_Max_Attempts As Integer

        SAMPLING_TIME_INTERNAL = 0.00000025
        TX_CAPTURE_TIME_INTERNAL = 0.000001
        samples_per_us_INTERNAL = TX_CAPTURE_TIME_INTERNAL / SAMPLING_TIME_INTERNAL

        nStore_For_Reset_Detect_Max_Attempts = 0

        Dim pkt_union_start As Integer
        Dim union_no As Integer

        ' Set the SA Timeout to T100s
        SA.IOTimeout("T100s")


TOP_BREAK_OUT_POINT_RETEST:

        ' Make sure that all Instruments are set to the proper Signal Analyzer Reference Frequency.
        ' No more changes in RF are allowed here.  They were done before the test began.
        SA.Reset()
        SA.RefFrequency(bt_edr_base.REFERENCE_FREQUENCY_MODE_SA)

        ' Make sure that the SA has its internal RF Attenuation set properly
        If Not bt_edr_base.fnSetRFAttenuation(SA, iPowerClass, 3.0, dRefLevel - 16) Then
            Me.AddReportLogEntry("WARNING: SA: Internal RF attenuation could not be set to optimal value; this could degrade the signal measurement.", True)
        End If

        SA.ResolutionBandwidth = 3
        SA.VideoBandwidth = 3
        SA.CenterFrequency = TX_freq
        SA.FrequencySpan = 0
        SA.GetIQData(TX_IQ_ARRAY, u_TX_ARRAY, TX_freq, "GFSK      ", iPowerClass, errorString)

        edr_packet_analysis.IQ_Analyze(SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL, TX_IQ_ARRAY, u_TX_ARRAY, magnitude_ARRAY, amplitude_ARRAY, phase_ARRAY, sync_phase_ARRAY, zero_crossing_ARRAY)
        pkt_location_ARRAY = edr_packet_analysis.find_AccessCode(sync_phase_ARRAY, SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL, MasterBdAddress)

        ' Access Code was detected, exit loop
        If pkt_location_ARRAY(0) <> 0 Then
            GoTo Continue_Test
        Else
            ' Cycle max 5 times to try to reset the SA if it loses the access code when it re-tunes the frequency.....
            If nStore_For_Reset_Detect_Max_Attempts < 5 Then
                nStore_For_Reset_Detect_Max_Attempts = nStore_For_Reset_Detect_Max_Attempts + 1
                GoTo TOP_BREAK_OUT_POINT_RETEST
            End If

            Throw New InstrumentsException("ERROR: Calculation of Unmodulated part: failed")
        End If

        ' Only keep the first valid starting in the union of possible points that the
        '    GFSK Only Part start points from.
Continue_Test:
        union_no = 0
        For pkt_union_start = 0 To pkt_location_ARRAY.Length - 1
            If pkt_location_ARRAY(pkt_union_start) + 500 < amplitude_ARRAY.Length Then
                If pkt_union_start <= 0 OrElse pkt_location_ARRAY(pkt_union_start) <> (pkt_location_ARRAY(pkt_union_start - 1) + 1) Then
                    If union_no = 0 Then
                        pkt_start_time_index_union_ARRAY(union_no) = pkt_location_ARRAY(pkt_union_start)
                        union_no = union_no + 1
                    Else
                        ReDim Preserve pkt_start_time_index_union_ARRAY(union_no)
                        pkt_start_time_index_union_ARRAY(union_no) = pkt_location_ARRAY(pkt_union_start)
                        union_no = union_no + 1
                    End If
                End If
            End If
        Next pkt_union_start


        If pkt_start_time_index_union_ARRAY(0) > 100 * samples_per_us_INTERNAL Then
            Return edr_packet_analysis.get_unmodulated_part_length(amplitude_ARRAY, pkt_start_time_index_union_ARRAY(0), SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)
        ElseIf UBound(pkt_start_time_index_union_ARRAY) >= 1 Then
            Return edr_packet_analysis.get_unmodulated_part_length(amplitude_ARRAY, pkt_start_time_index_union_ARRAY(1), SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)
        Else
            Throw New InstrumentsException("ERROR: Calculation of Unmodulated part: failed")
        End If

    End Function

    ''' <summary>
    '''  It will be the responsibility of the calling function
    ''' to ensure that the SA is set to the appropriate frequency and span, etc.
    ''' automation lable: Detect Center frequency
    ''' </summary>
    ''' <param name="PacketType"></param>
    ''' <param name="TX_freq"></param>
    ''' <param name="Modulation"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalculateUnmodulatedPart_EDR(ByVal SA As ISignalAnalyzer, ByVal PacketType As bt_edr_base.PacketType, ByVal iPowerClass As Integer, ByVal TX_freq As Integer, ByVal Modulation As String) As Double
        Dim errorString As String = " "
        Dim TX_IQ_ARRAY(40809), u_TX_ARRAY(40809) As Single
        Dim magnitude_ARRAY(40809), amplitude_ARRAY(40809), phase_ARRAY(40809) As Single
        Dim sync_phase_ARRAY(40808), zero_crossing_ARRAY(40808) As Single
        Dim i As Integer
        Dim TX_CAPTURE_TIME_INTERNAL, SAMPLING_TIME_INTERNAL As Double    ' in sec.
        Dim samples_per_us_INTERNAL As Integer
        Dim m As Integer
        Dim nStore_For_Reset_Detect_Max_Attempts As Integer

        Dim IsFoundValidSync_Sequence As Boolean
        Dim pkt_union_start As Integer
        Dim union_no As Integer

        SAMPLING_TIME_INTERNAL = 0.00000025
        TX_CAPTURE_TIME_INTERNAL = 0.000001
        samples_per_us_INTERNAL = TX_CAPTURE_TIME_INTERNAL / SAMPLING_TIME_INTERNAL

        nStore_For_Reset_Detect_Max_Attempts = 0
        Dim pkt_start_time_index_union_ARRAY(0) As Integer
        Dim pkt_preamble_trailer_location(0) As Integer
        IsFoundValidSync_Sequence = False
        Dim pkt_sync_sequence_location(0) As Integer

        ' Set the SA Timeout to T100s
        SA.IOTimeout("T100s")

TOP_BREAK_OUT_POINT_RETEST:
        ' Make sure that all Instruments are set to the proper Signal Analyzer Reference Frequency.
        ' No more changes in RF are allowed here.  They were done before the test began.
        SA.Reset()
        SA.RefFrequency(bt_edr_base.REFERENCE_FREQUENCY_MODE_SA)

        ' Make sure that the SA has its internal RF Attenuation set properly
        If Not bt_edr_base.fnSetRFAttenuation(SA, iPowerClass, 3.0, dRefLevel - 16) Then
            Me.AddReportLogEntry("WARNING: SA: Internal RF attenuation could not be set to optimal value; this could degrade the signal measurement.", True)
        End If

        SA.ResolutionBandwidth = 3
        SA.VideoBandwidth = 3
        SA.CenterFrequency = TX_freq
        SA.FrequencySpan = 0
        SA.GetIQData(TX_IQ_ARRAY, u_TX_ARRAY, TX_freq, Modulation, iPowerClass, errorString)
        edr_packet_analysis.IQ_Analyze(SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL, TX_IQ_ARRAY, u_TX_ARRAY, magnitude_ARRAY, amplitude_ARRAY, phase_ARRAY, sync_phase_ARRAY, zero_crossing_ARRAY)
        pkt_preamble_trailer_location = edr_packet_analysis.find_Preamble_Trailer(sync_phase_ARRAY, SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL, 500)
        m = 0
        If pkt_preamble_trailer_location(0) Then
            For i = 0 To pkt_preamble_trailer_location.Length - 1
                ' FIND THE SYNCHRONIZATION SEQUENCE
                IsFoundValidSync_Sequence = edr_packet_analysis.find_Sync_Sequence(phase_ARRAY, (pkt_preamble_trailer_location(i) + 130 * samples_per_us_INTERNAL + 3), 0.7853982F, SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)
                If IsFoundValidSync_Sequence Then
                    If m = 0 Then
                        pkt_sync_sequence_location(m) = pkt_preamble_trailer_location(i)
                        m = m + 1
                    Else
                        ReDim Preserve pkt_sync_sequence_location(m)
                        pkt_sync_sequence_location(m) = pkt_preamble_trailer_location(i)
                        m = m + 1
                        Continue For
                    End If
                End If

                IsFoundValidSync_Sequence = edr_packet_analysis.find_Sync_Sequence(phase_ARRAY, (pkt_preamble_trailer_location(i) + 131 * samples_per_us_INTERNAL), 0.7853982F, SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)
                If IsFoundValidSync_Sequence Then
                    If m = 0 Then
                        pkt_sync_sequence_location(m) = pkt_preamble_trailer_location(i)
                        m = m + 1
                    Else
                        ReDim Preserve pkt_sync_sequence_location(m)
                        pkt_sync_sequence_location(m) = pkt_preamble_trailer_location(i)
                        m = m + 1
                        Continue For
                    End If
                End If

                IsFoundValidSync_Sequence = edr_packet_analysis.find_Sync_Sequence(phase_ARRAY, (pkt_preamble_trailer_location(i) + 131 * samples_per_us_INTERNAL + 1), 0.7853982F, SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)
                If IsFoundValidSync_Sequence Then
                    If m = 0 Then
                        pkt_sync_sequence_location(m) = pkt_preamble_trailer_location(i)
                        m = m + 1

                    Else
                        ReDim Preserve pkt_sync_sequence_location(m)
                        pkt_sync_sequence_location(m) = pkt_preamble_trailer_location(i)
                        m = m + 1
                    End If
                End If

            Next i
        End If

        ' Access Code was detected, exit loop
        If pkt_sync_sequence_location(0) <> 0 Then
            GoTo Continue_Test
        Else
            ' Cycle max 5 times to try to reset the SA if it loses the access code when it re-tunes the frequency.....
            If nStore_For_Reset_Detect_Max_Attempts < 5 Then
                nStore_For_Reset_Detect_Max_Attempts = nStore_For_Reset_Detect_Max_Attempts + 1
                GoTo TOP_BREAK_OUT_POINT_RETEST
            End If

            Throw New InstrumentsException("ERROR: Calculation of Unmodulated part: failed")
        End If


        ' Only keep the first valid starting in the union of possible points that the
        '    GFSK Only Part start points from.
Continue_Test:

        union_no = 0
        For pkt_union_start = 0 To pkt_sync_sequence_location.Length - 1
            If pkt_sync_sequence_location(pkt_union_start) + 500 < amplitude_ARRAY.Length Then

                If pkt_union_start <= 0 OrElse pkt_sync_sequence_location(pkt_union_start) <> (pkt_sync_sequence_location(pkt_union_start - 1) + 1) Then
                    If union_no = 0 Then
                        pkt_start_time_index_union_ARRAY(union_no) = pkt_sync_sequence_location(pkt_union_start)
                        union_no = union_no + 1
                    Else

                        ReDim Preserve pkt_start_time_index_union_ARRAY(union_no)
                        pkt_start_time_index_union_ARRAY(union_no) = pkt_sync_sequence_location(pkt_union_start)
                        union_no = union_no + 1
                    End If
                End If
            End If
        Next pkt_union_start


        ' Check the packet type of the demodulated burst against the packet type set on the tester.
        If PacketType <> edr_packet_analysis.get_packet_type(pkt_start_time_index_union_ARRAY(0), sync_phase_ARRAY, SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL) Then
            RaiseError("WARNING: Packet type of demodulated burst does not match packet type set by tester before.")
        End If

        If pkt_start_time_index_union_ARRAY(0) > 100 * samples_per_us_INTERNAL Then
            Return edr_packet_analysis.get_unmodulated_part_length(amplitude_ARRAY, pkt_start_time_index_union_ARRAY(0), SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)
        ElseIf UBound(pkt_start_time_index_union_ARRAY) >= 1 Then
            Return edr_packet_analysis.get_unmodulated_part_length(amplitude_ARRAY, pkt_start_time_index_union_ARRAY(1), SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)
        Else
            Throw New InstrumentsException("ERROR: Calculation of Unmodulated part: failed")
        End If


    End Function

    ''' <summary>
    ''' automation lable: Detect center frequency
    ''' </summary>
    ''' <param name="PacketType"></param>
    ''' <param name="TX_freq"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalculateUnmodulatedPart_BLE(ByVal SA As ISignalAnalyzer, ByVal PacketType As bt_edr_base.PacketType, ByVal TX_freq As Integer, ByVal iPowerClass As Integer) As Double
        Dim AccessCode As String = gC_LE_TestSyncWord
        Dim Preamble As String = "10101010"
        Dim PreambleExp0 As String = "01010101"
        Dim AccessCodeSequence As String = ""

        If AccessCode.Substring(0, 1) = "1" Then
            AccessCodeSequence = Preamble & AccessCode
        Else
            AccessCodeSequence = PreambleExp0 & AccessCode
        End If

        Dim errorString As String = " "
        Dim TX_IQ_ARRAY(40809), u_TX_ARRAY(40809) As Single
        Dim magnitude_ARRAY(40809), amplitude_ARRAY(40809), phase_ARRAY(40809) As Single
        Dim sync_phase_ARRAY(40808), zero_crossing_ARRAY(40808) As Single
        Dim TX_CAPTURE_TIME_INTERNAL, SAMPLING_TIME_INTERNAL As Double    ' in sec.
        Dim samples_per_us_INTERNAL As Integer
        Dim nStore_For_Reset_Detect_Max_Attempts As Integer
        Dim pkt_union_start As Integer

        SAMPLING_TIME_INTERNAL = 0.00000025
        TX_CAPTURE_TIME_INTERNAL = 0.000001
        samples_per_us_INTERNAL = TX_CAPTURE_TIME_INTERNAL / SAMPLING_TIME_INTERNAL

        nStore_For_Reset_Detect_Max_Attempts = 0
        Dim pkt_start_time_index_union_ARRAY(0) As Integer
        Dim pkt_sync_sequence_location(0) As Integer

        ' Set the SA Timeout to T100s
        SA.IOTimeout("T100s")

TOP_BREAK_OUT_POINT_RETEST:
        ' Make sure that all Instruments are set to the proper Signal Analyzer Reference Frequency.
        ' No more changes in RF are allowed here.  They were done before the test began.
        SA.Reset()
        SA.RefFrequency(bt_edr_base.REFERENCE_FREQUENCY_MODE_SA)
        dRefLevel = 20.0

        ' Make sure that the SA has its internal RF Attenuation set properly
        If Not bt_edr_base.fnSetRFAttenuation(SA, iPowerClass, 3.0, dRefLevel - 16) Then
            Me.AddReportLogEntry("WARNING: SA: Internal RF attenuation could not be set to optimal value; this could degrade the signal measurement.", True)
        End If

        SA.ResolutionBandwidth = 3
        SA.VideoBandwidth = 3
        SA.CenterFrequency = TX_freq
        SA.FrequencySpan = 0
        SA.GetIQData(TX_IQ_ARRAY, u_TX_ARRAY, TX_freq, "GFSK LE", iPowerClass, errorString)
        edr_packet_analysis.IQ_Analyze(SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL, TX_IQ_ARRAY, u_TX_ARRAY, magnitude_ARRAY, amplitude_ARRAY, phase_ARRAY, sync_phase_ARRAY, zero_crossing_ARRAY)

        pkt_sync_sequence_location = edr_packet_analysis.find_bin_sequence_in_FSK(AccessCodeSequence, sync_phase_ARRAY, SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)

        ' Access Code was detected, exit loop
        If pkt_sync_sequence_location(0) <> 0 Then
            GoTo Continue_Test
        Else
            ' Cycle max 5 times to try to reset the SA if it loses the access code when it re-tunes the frequency.....
            If nStore_For_Reset_Detect_Max_Attempts < 5 Then
                nStore_For_Reset_Detect_Max_Attempts = nStore_For_Reset_Detect_Max_Attempts + 1
                GoTo TOP_BREAK_OUT_POINT_RETEST
            End If

            Throw New InstrumentsException("ERROR: Calculation of Unmodulated part: failed")
        End If


        ' Only keep the first valid starting in the union of possible points that the
        '    GFSK Only Part start points from.
Continue_Test:

        Dim union_no As Integer = 0
        For pkt_union_start = 0 To pkt_sync_sequence_location.Length - 1
            If pkt_sync_sequence_location(pkt_union_start) + 500 < amplitude_ARRAY.Length Then

                If pkt_union_start <= 0 OrElse pkt_sync_sequence_location(pkt_union_start) <> (pkt_sync_sequence_location(pkt_union_start - 1) + 1) Then
                    If union_no = 0 Then
                        pkt_start_time_index_union_ARRAY(union_no) = pkt_sync_sequence_location(pkt_union_start)
                        union_no = union_no + 1
                    Else

                        ReDim Preserve pkt_start_time_index_union_ARRAY(union_no)
                        pkt_start_time_index_union_ARRAY(union_no) = pkt_sync_sequence_location(pkt_union_start)
                        union_no = union_no + 1
                    End If
                End If
            End If
        Next pkt_union_start


        If pkt_start_time_index_union_ARRAY(0) > 100 * samples_per_us_INTERNAL Then
            Return edr_packet_analysis.get_unmodulated_part_length(amplitude_ARRAY, pkt_start_time_index_union_ARRAY(0), SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)
        ElseIf UBound(pkt_start_time_index_union_ARRAY) >= 1 Then
            Return edr_packet_analysis.get_unmodulated_part_length(amplitude_ARRAY, pkt_start_time_index_union_ARRAY(1), SAMPLING_TIME_INTERNAL, TX_CAPTURE_TIME_INTERNAL)
        Else
            Throw New InstrumentsException("ERROR: Calculation of Unmodulated part: failed")
        End If

    End Function

    Public Sub SweepAndRetry(ByRef SA As ISignalAnalyzer, ByVal sweepCount As Integer)
        Dim nRetryMaxCount As Integer = 2
        Dim bRetryNeeded As Boolean = False
        Dim ErrorString As String = ""

        Do
            bRetryNeeded = False
            Try
                SA.Sweep(sweepCount)
            Catch ex As Exception
                AddDetailLogEntry("Exception trying to get SA to Sweep. Attempt a Reconnect and try the sweep setup again. " & nRetryMaxCount.ToString & " Sweep Count: " & sweepCount.ToString)
                nRetryMaxCount = nRetryMaxCount - 1
                bRetryNeeded = True
                ErrorString = ex.Message
                SA.Close()
                Me.LoadTestInstruments(Me.m_instrumentConfiguration, ErrorString, SA, Nothing, Nothing, Nothing, Nothing, Nothing, LOAD_SA)
            End Try
        Loop While bRetryNeeded And nRetryMaxCount >= 0

        If bRetryNeeded Then
            AddReportLogEntry("Error initiating Sweep on Signal Analyzer. Instrument failed to respond after 3 attempts.", True)
            Throw New Exception(ErrorString)
        End If


    End Sub

    Public Sub ReferenceLevelAndRetry(ByRef SA As ISignalAnalyzer, ByVal refLevel As Integer)
        Dim nRetryMaxCount As Integer = 2
        Dim bRetryNeeded As Boolean = False
        Dim ErrorString As String = ""

        Do
            bRetryNeeded = False
            Try
                SA.ReferenceLevel = refLevel
            Catch ex As Exception
                AddDetailLogEntry("Exception trying to get SA to set/get Reference Level. Attempt a Reconnect and try the sweep setup again. " & nRetryMaxCount.ToString & " Ref Level: " & refLevel.ToString)
                nRetryMaxCount = nRetryMaxCount - 1
                bRetryNeeded = True
                ErrorString = ex.Message
                SA.Close()
                Me.LoadTestInstruments(Me.m_instrumentConfiguration, ErrorString, SA, Nothing, Nothing, Nothing, Nothing, Nothing, LOAD_SA)
            End Try
        Loop While bRetryNeeded And nRetryMaxCount >= 0

        If bRetryNeeded Then
            AddReportLogEntry("Error initiating RefLevel on Signal Analyzer. Instrument failed to respond after 3 attempts.", True)
            Throw New Exception(ErrorString)
        End If


    End Sub

    ''' <summary>
    ''' Must be used in conjunction with "GetAverageAndMaxPowerFromTrace"
    ''' </summary>
    ''' <param name="traceData">Trace Data Aquired in SA in Measurement Window</param>
    ''' <returns>True if is determined that a real packet has been captured.</returns>
    ''' <remarks></remarks>
    Public Function CheckForRealPacket(ByRef traceData() As PowerTimePair) As Boolean
        Dim IsRealPacket As Boolean = True
        Dim MaxPowerLevel As Double = -999.0
        Dim MinPowerLevel As Double = 999.0
        Dim TraceRange As Double
        Dim BurstPowerTolerance As Integer = 3
        Dim i As Integer = 0
        Dim PowerThresholdFoundAtLeastOnce As Boolean
        Dim FirstTraceDataPointWithinPowerThreshold, LastTraceDataPointWithinPowerThreshold As Integer
        Dim StartPointsFound As Integer = 0

        If gbSATraceActivate Then
            saveTraceToDebugFile(traceData)
        End If

        For i = 0 To UBound(traceData)
            MaxPowerLevel = Math.Max(traceData(i).PowerLevel, MaxPowerLevel)
            MinPowerLevel = Math.Min(traceData(i).PowerLevel, MinPowerLevel)
        Next

        TraceRange = Math.Abs(MaxPowerLevel - MinPowerLevel)
        If TraceRange < 20.0 Then
            AddDetailLogEntry("Failed to catch the burst,max and min(noise) power are less than 20 dB apart")
            Return False
        End If

        If traceData(1).PowerLevel > MaxPowerLevel - BurstPowerTolerance Then
            AddDetailLogEntry("The trace already starts within the burst. tighten tolerance. The start of the burst may be getting cut off. Adjust the Unmodulated_Part_Before value or SA. Continuing measurement.")
            AddDetailLogEntry("Max Power = " & MaxPowerLevel & ", Min Power = " & MinPowerLevel & ", Burst Power Tolerance = " & BurstPowerTolerance)
            BurstPowerTolerance = 1
        End If


        PowerThresholdFoundAtLeastOnce = False

        While BurstPowerTolerance <= MaxPowerLevel - MinPowerLevel - 1 And Not PowerThresholdFoundAtLeastOnce

            Dim BurstStartFound, BurstEndFound As Boolean

            BurstStartFound = False
            BurstEndFound = False
            FirstTraceDataPointWithinPowerThreshold = 0
            StartPointsFound = 0
            LastTraceDataPointWithinPowerThreshold = 0
            i = 0

            ' For each point in the trace
            While i <= UBound(traceData) And Not PowerThresholdFoundAtLeastOnce

                ' If we are within the specified threshold.
                ' Note: When previously it is greater than then Begin the search, otherwise find end
                ' search.
                If traceData(i).PowerLevel > MaxPowerLevel - BurstPowerTolerance Then
                    'This is our buffer to allow for the modulation as that can cause it to be slightly below the threshold
                    If Not BurstStartFound Then
                        FirstTraceDataPointWithinPowerThreshold = i
                    End If

                    BurstStartFound = True
                    StartPointsFound = StartPointsFound + 1
                    AddDetailLogEntry("Found Burst Start")

                End If

                ' If we were found start and this one is less than our threshold, mark it as the last one.
                If BurstStartFound And traceData(i).PowerLevel < MaxPowerLevel - BurstPowerTolerance Then
                    LastTraceDataPointWithinPowerThreshold = i
                    BurstEndFound = True
                    AddDetailLogEntry("Found Burst End")
                End If

                ' If we have found both a start and an end then we end the search
                If BurstEndFound And BurstStartFound Then
                    'If the Burst found is not longer than 60% of the total allocated
                    'trace collection time, continue searching; otherwise exit loop
                    If StartPointsFound < (UBound(traceData) * 0.6) Then
                        BurstEndFound = False
                        BurstStartFound = False
                        StartPointsFound = 0
                    Else
                        AddDetailLogEntry("Found burst: " & StartPointsFound & "; minimum length: " & (UBound(traceData) * 0.6).ToString)
                        PowerThresholdFoundAtLeastOnce = True
                    End If
                End If

                i = i + 1
            End While
            If Not PowerThresholdFoundAtLeastOnce Then
                BurstPowerTolerance = BurstPowerTolerance + 2
                AddDetailLogEntry("Burst Power Tolerant upped to: " & BurstPowerTolerance)
            End If
        End While
        If Not PowerThresholdFoundAtLeastOnce Then AddDetailLogEntry("Function End: Failed to locate the burst, could not determine burst start and/or burst end")
        Return PowerThresholdFoundAtLeastOnce

    End Function

    Public Sub saveTraceToDebugFile(ByVal traceData() As PowerTimePair)
        Dim sFile As String = "C:\Temp\SATrace.txt"
        If File.Exists(sFile) Then
            File.Delete(sFile)
        End If

        Dim objStreamWriter As New StreamWriter(sFile, True)

        For Each ptp As PowerTimePair In traceData
            objStreamWriter.WriteLine(ptp.TimeStamp.ToString & " ; " & ptp.PowerLevel.ToString)
        Next

        objStreamWriter.Close()

    End Sub


    Public Function loadTraceDataFromDebugFile() As PowerTimePair()
        Dim sFile As String = "C:\Temp\SATrace.txt"

        Dim objStreamReader As New StreamReader(sFile)
        Dim fileString As String = objStreamReader.ReadToEnd
        Dim sLine() As String = fileString.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim returnPTP(UBound(sLine)) As PowerTimePair
        Dim x As Integer

        For x = 0 To UBound(sLine)
            returnPTP(x).TimeStamp = CDbl(sLine(x).Split(Chr(32))(0))
            returnPTP(x).PowerLevel = CDbl(sLine(x).Split(Chr(32))(2))
        Next

        Return returnPTP

    End Function


    ''' <summary>
    ''' Must be used in conjunction with "CheckForRealPacket"
    ''' </summary>
    ''' <param name="AverageBurstPower_mW">Average Power in mW</param>
    ''' <param name="AverageBurstPower_dBm">Average Power in dBm</param>
    ''' <param name="MaxBurstPower_mW">Burst Power in mW</param>
    ''' <param name="MaxBurstPower_dBm">Max Power Level in dBm</param>
    ''' <param name="MeasurementStart">Start of measurement Approximately: Burst Start + 20us</param>
    ''' <param name="MeasurementStop">End of measurement Approximately: Burst End - 20us</param>
    ''' <param name="traceData">SA Trace Data in Measurement Window</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAverageAndMaxPowerFromTrace(ByRef AverageBurstPower_mW As Double, ByRef AverageBurstPower_dBm As Double, _
                                                    ByRef MaxBurstPower_mW As Double, ByRef MaxBurstPower_dBm As Double, ByVal MeasurementStart As Integer, _
                                                    ByVal MeasurementStop As Integer, ByVal traceData() As PowerTimePair) As Boolean
        Dim i As Integer = 0
        Dim TotalCountMeasured As Integer = 0

        While traceData(i).TimeStamp < MeasurementStart / 1000000.0
            If i = UBound(traceData) Then
                Throw New InstrumentsException("ERROR: Captured burst too short.")
            End If
            i = i + 1
        End While


        While traceData(i).TimeStamp <= MeasurementStop / 1000000.0

            If i = UBound(traceData) Then
                Throw New InstrumentsException("ERROR: Captured burst too short.")
            End If
            i = i + 1
            MaxBurstPower_mW = Math.Max(dBmTomW(traceData(i).PowerLevel), MaxBurstPower_mW)
            AverageBurstPower_mW = AverageBurstPower_mW + dBmTomW(traceData(i).PowerLevel)
            TotalCountMeasured = TotalCountMeasured + 1

        End While

        AverageBurstPower_mW = AverageBurstPower_mW / TotalCountMeasured
        AverageBurstPower_dBm = mWTodBm(AverageBurstPower_mW)
        MaxBurstPower_dBm = mWTodBm(MaxBurstPower_mW)

        Return True

    End Function

    Public Function fnConvertStringToInteger(ByVal sString As String, ByRef dDouble As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Try
            dDouble = CInt(sString)
        Catch ex As Exception
            bReturnValue = False
        End Try

        Return bReturnValue
    End Function

#Region "CopyChart2Clipboard"


    ''' <summary>
    ''' Add clipboard content to the log file.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub AddClipBoardToLog()
        m_userInterface.PasteClipBoard()
    End Sub

    Protected Sub copycharttoclipboard()
        ute.gfChart.CopyChartToClipBoard()
        AddClipBoardToLog()
    End Sub

    Protected Sub TestChartCopyToClipboard()
        ute.gfChartCopy.CopyChartToClipBoard()
        AddClipBoardToLog()
    End Sub


#End Region 'CopyChart2Clipboard

    Protected Overridable Function fnCheckTestCaseParameters() As Boolean
        Return True
    End Function

    Protected Overridable Function fnGetTxRxFrequencyPartner(ByVal nFreq As Integer) As Integer
        Return fnGetTxRxFrequencyPartner(nFreq, bt_edr_base.LoopbackMode.Loopback)
    End Function

    Protected Overridable Function fnGetTxRxFrequencyPartner(ByVal nFreq As Integer, ByVal testMode As bt_edr_base.LoopbackMode) As Integer
        Dim partnerFrequency As Integer = nFreq
        If testMode = bt_edr_base.LoopbackMode.Loopback Then
            If nFreq > 2420 Then
                partnerFrequency = 2402
            Else
                partnerFrequency = 2480
            End If
        End If
        Return partnerFrequency
    End Function

#End Region ' Methods Exposed via the ITestCase Inteface

#End Region ' ITestCase implementation

#End Region '  ITestCase Implementation...


#Region "Local members, implementing local abstract methods from the base class....."

    Public MustOverride Function GetCustomParameterLabel(ByVal Index As Integer) As String Implements ITestCase.GetCustomParameterLabel

    Public MustOverride Function GetCustomParameterStrings(ByVal Index As Integer) As String() Implements ITestCase.GetCustomParameterStrings

    Public MustOverride Function GetCustomParameterValue(ByVal Index As Integer, ByVal Value As Integer) As String Implements ITestCase.GetCustomParameterValue

#Region "TestCaseBase, local members and functions..."

    Public ReadOnly Property PreviousState() As eState Implements ITestCase.PreviousState
        Get
            Return Me.m_preSate
        End Get
    End Property

#Region "Virtual members facing outside..."
    ''' <summary>
    ''' This is an implementation of the DisplayTestCaseName property.  It simply returns the
    ''' m_testCaseName string.  The primary purpose of this property name is to allow a subclass to
    ''' append, prepend or construct some information for the calling function rather than just having to
    ''' read the private data member variable.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property DisplayTestCaseName() As String
        Get
            Return Me.m_testCaseName
        End Get
    End Property

    ''' <summary>
    ''' Provided to allow a caller to access the m_testCaseDescrition data member as a read-only property
    ''' rather than a variable that must be accessed directly.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property DisplayTestCaseDescription() As String
        Get
            Return Me.m_testCaseDescription
        End Get
    End Property
#End Region

#End Region

#Region "Protected members and functions..."

#Region "Reporting TX/RX Frequency"

    Public Sub Report_RxFreq(ByVal m_fRX As String)
        Me.AddReportLogEntry("OUT Rx Frequency:".PadRight(ute.giNumOfSpaces) + m_fRX + " MHz", False)
        ParametersFile_LogEntry("OUT Rx Frequency", m_fRX)
    End Sub

    Public Sub Report_TxFreq(ByVal m_fTX As Integer)
        Me.AddReportLogEntry("OUT Tx Frequency:".PadRight(ute.giNumOfSpaces) + CStr(m_fTX) + " MHz", False)
        ParametersFile_LogEntry("OUT Tx Frequency", CStr(m_fTX))
    End Sub

#End Region ' Reporting TX/RX Frequency

#Region "Reporting Packet Type"

    Public Sub Report_PacketType(ByVal m_PacketType As String)
        Me.AddReportLogEntry("Packet Type:".PadRight(ute.giNumOfSpaces) + m_PacketType, False)
        ParametersFile_LogEntry("Packet Type", m_PacketType)
    End Sub

#End Region

#Region "Reporting Payload Pattern"

    Public Sub Report_PayloadPattern(ByVal m_PayloadPattern As String)
        Me.AddReportLogEntry("Payload Pattern:".PadRight(ute.giNumOfSpaces) + m_PayloadPattern, False)
        ParametersFile_LogEntry("Payload Pattern", m_PayloadPattern)
    End Sub

#End Region

#Region "Reporting Hopping"

    Public Sub Report_Hopping(ByVal m_hopping As String)
        Me.AddReportLogEntry("Hopping:".PadRight(ute.giNumOfSpaces) + m_hopping, False)
        ParametersFile_LogEntry("Hopping", m_hopping)
    End Sub

#End Region

#Region "Reporting Test Mode"

    Public Sub Report_TestMode(ByVal m_TestMode As String)
        Me.AddReportLogEntry("Test Mode:".PadRight(ute.giNumOfSpaces) + m_TestMode, False)
        ParametersFile_LogEntry("Test Mode", m_TestMode)
    End Sub
#End Region

#Region "Reporting Power Level"

    Public Sub Report_OUTTxPower(ByVal m_PowerLevel As String)
        Me.AddReportLogEntry("OUT TX Power:".PadRight(ute.giNumOfSpaces) + m_PowerLevel, False)
        ParametersFile_LogEntry("OUT TX Power", m_PowerLevel)
    End Sub

    Public Sub Report_BTTxPower(ByVal m_txPowerLevel_dBm As String)
        Me.AddReportLogEntry("BT TX Power:".PadRight(ute.giNumOfSpaces) + m_txPowerLevel_dBm & " dBm", False)
        ParametersFile_LogEntry("BT TX Power", m_txPowerLevel_dBm)
    End Sub

#End Region

#Region "Reporting Whitening Mode"

    Public Sub Report_Whitening(ByVal m_WhiteningMode As String)
        Me.AddReportLogEntry("Whitening:".PadRight(ute.giNumOfSpaces) + m_WhiteningMode, False)
        ParametersFile_LogEntry("Whitening", m_WhiteningMode)
    End Sub

#End Region

#Region "Reporting Reference Frequency Mode"

    Public Sub Report_RefFreqMode(ByVal m_reffreqMode As String)
        Me.AddReportLogEntry("Ref Frequency Mode:".PadRight(ute.giNumOfSpaces) + m_reffreqMode, False)
        ParametersFile_LogEntry("Ref Frequency Mode", m_reffreqMode)
    End Sub

#End Region

#Region "Reporting No of Bits for BER"

    Public Sub Report_NoOfBitsForBER(ByVal m_NoOfBits As String)
        Me.AddReportLogEntry("No of Bits for BER:".PadRight(ute.giNumOfSpaces) + m_NoOfBits, False)
        ParametersFile_LogEntry("No of Bits for BER", m_NoOfBits)
    End Sub

#End Region

#Region "Reporting BER Limit"

    Public Sub Report_BERLimit(ByVal m_BERLimit As String)
        Me.AddReportLogEntry("BER Limit:".PadRight(ute.giNumOfSpaces) + m_BERLimit, False)
        ParametersFile_LogEntry("BER Limit", m_BERLimit)
    End Sub

#End Region

#Region "Reporting Interference Start Frequency"
    Public Sub Report_InterferenceStartFrequency(ByVal m_InterfererFreqStart_MHz As String)
        Me.AddReportLogEntry("Interference Start Frequency:".PadRight(ute.giNumOfSpaces) + m_InterfererFreqStart_MHz & " MHz", False)
        ParametersFile_LogEntry("Interference Start Frequency", m_InterfererFreqStart_MHz)
    End Sub
#End Region

#Region "Reporting Interference Stop Frequency"
    Public Sub Report_InterferenceStopFrequency(ByVal m_InterfererFreqStop_MHz As String)
        Me.AddReportLogEntry("Interference Stop Frequency:".PadRight(ute.giNumOfSpaces) + m_InterfererFreqStop_MHz & " MHz", False)
        ParametersFile_LogEntry("Interference Stop Frequency", m_InterfererFreqStop_MHz)
    End Sub
#End Region

#Region "Reporting Number of Packets"
    Public Sub Report_NumberOfPackets(ByVal m_NoOfPackets As String)
        Me.AddReportLogEntry("Number of Packets:".PadRight(ute.giNumOfSpaces) + m_NoOfPackets, False)
        ParametersFile_LogEntry("Number of Packets", m_NoOfPackets)
    End Sub
#End Region

#Region "Reporting Sync BER Limit"

    Public Sub Report_SyncBERLimit(ByVal m_SyncSeque_LIMIT As String)
        Me.AddReportLogEntry("Sync BER Limit:".PadRight(ute.giNumOfSpaces) + m_SyncSeque_LIMIT + " Bit(s)/Packet", False)
        ParametersFile_LogEntry("Sync BER Limit", m_SyncSeque_LIMIT)
    End Sub

#End Region

#Region "Reporting Trailer BER Limit"

    Public Sub Report_TrailerBERLimit(ByVal m_Trailer_LIMIT As String)
        Me.AddReportLogEntry("Trailer BER Limit:".PadRight(ute.giNumOfSpaces) + m_Trailer_LIMIT + " Bit(s)/Packet", False)
        ParametersFile_LogEntry("Trailer BER Limit", m_Trailer_LIMIT)
    End Sub

#End Region

#Region "Reporting Measurement Uncertainty"
    Public Sub Report_MeasurementUncertainty(ByVal m_delta_limit As String)
        Me.AddReportLogEntry("Measurement Uncertainty:".PadRight(ute.giNumOfSpaces) + m_delta_limit + " µsec", False)
        ParametersFile_LogEntry("Measurement Uncertainty", m_delta_limit)
    End Sub
#End Region

#Region "Reporting Measurement Limit"

    Public Sub Report_MeasurementLimit(ByVal m_measurementLimit As String)
        Me.AddReportLogEntry("Measurement Limit:".PadRight(ute.giNumOfSpaces) + m_measurementLimit + "%", False)
        ParametersFile_LogEntry("Measurement Limit", m_measurementLimit)
    End Sub

#End Region

#Region "Reporting Measurement Frequency"

    Public Sub Report_MeasurementFrequency(ByVal m_Measurement_Freq_Str As String)
        Me.AddReportLogEntry("Measurement Frequency:".PadRight(ute.giNumOfSpaces) + m_Measurement_Freq_Str + " MHz", False)
        ParametersFile_LogEntry("Measurement Frequency", m_Measurement_Freq_Str)
    End Sub

#End Region

#Region "Reporting Measurement Power Start"

    Public Sub Report_MeasurementPowerStart(ByVal m_SA_AveragePowerStart_Percent As String)
        Me.AddReportLogEntry("Measurement Power Start:".PadRight(ute.giNumOfSpaces) + m_SA_AveragePowerStart_Percent + " %", False)
        ParametersFile_LogEntry("Measurement Power Start", m_SA_AveragePowerStart_Percent)
    End Sub

#End Region

#Region "Reporting Measurement Power Stop"

    Public Sub Report_MeasurementPowerStop(ByVal m_SA_AveragePowerStop_Percent As String)
        Me.AddReportLogEntry("Measurement Power Stop:".PadRight(ute.giNumOfSpaces) + m_SA_AveragePowerStop_Percent + " %", False)
        ParametersFile_LogEntry("Measurement Power Stop", m_SA_AveragePowerStop_Percent)
    End Sub

#End Region

#Region "Reporting Signal Analyzer Span"
    Public Sub Report_SignalAnalyzerSpan(ByVal m_span As String)
        Me.AddReportLogEntry("Signal Analyzer Span:".PadRight(ute.giNumOfSpaces) + m_span + " MHz", False)
        ParametersFile_LogEntry("Signal Analyzer Span", m_span)
    End Sub
#End Region

#Region "Reporting Span For Sweep Time"
    Public Sub Report_SpanforSweepTime(ByVal m_sweeptimeSpan As String)
        Me.AddReportLogEntry("Span for Sweep Time :".PadRight(ute.giNumOfSpaces) + m_sweeptimeSpan + " MHz", False)
        ParametersFile_LogEntry("Span for Sweep Time", m_sweeptimeSpan)
    End Sub
#End Region

#Region "Reporting Spectral Power Density Drop Limit"
    Public Sub Report_SpectralPowerDensityDropLimit(ByVal m_powerDensityLimit As String)
        Me.AddReportLogEntry("Spectral Power Density Drop Limit:".PadRight(ute.giNumOfSpaces) + m_powerDensityLimit & " dBm", False)
        ParametersFile_LogEntry("Spectral Power Density Drop Limit", m_powerDensityLimit)
    End Sub
#End Region

#Region "Reporting Number of Sweeps"
    Public Sub Report_NumberofSweeps(ByVal m_sweepCount As String)
        Me.AddReportLogEntry("Number of Sweeps:".PadRight(ute.giNumOfSpaces) + m_sweepCount, False)
        ParametersFile_LogEntry("Number of Sweeps", m_sweepCount)
    End Sub
#End Region

#Region "Reporting Measurement Start Frequency"
    Public Sub Report_MeasurementStartFrequency(ByVal m_startFrequency_MHz As String)
        Me.AddReportLogEntry("Measurement Start Frequency:".PadRight(ute.giNumOfSpaces) + m_startFrequency_MHz + " MHz", False)
        ParametersFile_LogEntry("Measurement Start Frequency", m_startFrequency_MHz)
    End Sub
#End Region

#Region "Reporting Measurement Stop Frequency"
    Public Sub Report_MeasurementStopFrequency(ByVal m_stopFrequency_MHz As String)
        Me.AddReportLogEntry("Measurement Stop Frequency:".PadRight(ute.giNumOfSpaces) + m_stopFrequency_MHz + " MHz", False)
        ParametersFile_LogEntry("Measurement Stop Frequency", m_stopFrequency_MHz)
    End Sub
#End Region

#Region "Reporting PSK Average Percent Start"
    Public Sub Report_PSKAveragePercentStart(ByVal m_SA_AveragePowerStart_Percent As String)
        Me.AddReportLogEntry("PSK Average Percent Start:".PadRight(ute.giNumOfSpaces) + m_SA_AveragePowerStart_Percent + " %", False)
        ParametersFile_LogEntry("PSK Average Percent Start", m_SA_AveragePowerStart_Percent)
    End Sub
#End Region

#Region "Reporting PSK Average Percent Stop"
    Public Sub Report_PSKAveragePercentStop(ByVal m_SA_AveragePowerStop_Percent As String)
        Me.AddReportLogEntry("PSK Average Percent Stop:".PadRight(ute.giNumOfSpaces) + m_SA_AveragePowerStop_Percent + " %", False)
        ParametersFile_LogEntry("PSK Average Percent Stop", m_SA_AveragePowerStop_Percent)
    End Sub
#End Region

#Region "Reporting Number of 50µs Blocks"

    Public Sub Report_NumberOf50Blocks(ByVal m_No_Blocks As String)
        Me.AddReportLogEntry("Number of 50µs Blocks:".PadRight(ute.giNumOfSpaces) + m_No_Blocks, False)
        ParametersFile_LogEntry("Number of 50 Blocks", m_No_Blocks)
    End Sub

#End Region

#Region "Reporting Use Enhanced Power Control"

    Public Sub Report_UseEnhancedPowerControl(ByVal m_UseEnhancedPowerControl As String)
        Me.AddReportLogEntry("Use Enhanced Power Control:".PadRight(ute.giNumOfSpaces) + m_UseEnhancedPowerControl, False)
        ParametersFile_LogEntry("Use Enhanced Power Control", m_UseEnhancedPowerControl)
    End Sub

#End Region

#Region "Reporting GFSK Modulation Supported"

    Public Sub Report_GFSKModulationSupported(ByVal m_GFSKModulationSupported As String)
        Me.AddReportLogEntry("GFSK Modulation Supported:".PadRight(ute.giNumOfSpaces) + m_GFSKModulationSupported, False)
        ParametersFile_LogEntry("GFSK Modulation Supported", m_GFSKModulationSupported)
    End Sub

#End Region

#Region "Reporting Pi/4DQPSK Modulation Supported"

    Public Sub Report_Pi4DQPSKModulationSupported(ByVal m_Pi4DQPSKModulationSupported As String)
        Me.AddReportLogEntry("Pi/4DQPSK Modulation Supported:".PadRight(ute.giNumOfSpaces) + m_Pi4DQPSKModulationSupported, False)
        ParametersFile_LogEntry("Pi/4DQPSK Modulation Supported", m_Pi4DQPSKModulationSupported)
    End Sub

#End Region

#Region "Reporting 8DPSK Modulation Supported"

    Public Sub Report_8DPSKModulationSupported(ByVal m_8DPSKModulationSupported As String)
        Me.AddReportLogEntry("8DPSK Modulation Supported:".PadRight(ute.giNumOfSpaces) + m_8DPSKModulationSupported, False)
        ParametersFile_LogEntry("8DPSK Modulation Supported", m_8DPSKModulationSupported)
    End Sub

#End Region

#Region "Reporting Header Avg Power Start"

    Public Sub Report_HeaderAvgPowerStart(ByVal m_SA_AveragePowerStart_Percent As String)
        Me.AddReportLogEntry("Header Avg. Power Start:".PadRight(ute.giNumOfSpaces) + m_SA_AveragePowerStart_Percent + " %", False)
        ParametersFile_LogEntry("Header Avg. Power Start", m_SA_AveragePowerStart_Percent)
    End Sub

#End Region

#Region "Reporting Header Avg Power Stop"

    Public Sub Report_HeaderAvgPowerStop(ByVal m_SA_AveragePowerStop_Percent As String)
        Me.AddReportLogEntry("Header Avg. Power Stop:".PadRight(ute.giNumOfSpaces) + m_SA_AveragePowerStop_Percent + " %", False)
        ParametersFile_LogEntry("Header Avg. Power Stop", m_SA_AveragePowerStop_Percent)
    End Sub

#End Region

#Region "Reporting PER Limit"

    Public Sub Report_PERLimit(ByVal m_Limit_PER_Percent As String)
        Me.AddReportLogEntry("PER Limit:".PadRight(ute.giNumOfSpaces) + m_Limit_PER_Percent + "%", False)
        ParametersFile_LogEntry("PER Limit", m_Limit_PER_Percent)

    End Sub

#End Region

#Region "Reporting Minimum Number of Packets"

    Public Sub Report_MinimumNumberOfPackets(ByVal m_No_of_Packets_Min As String)
        Me.AddReportLogEntry("Minimum Number of Packets:".PadRight(ute.giNumOfSpaces) + m_No_of_Packets_Min, False)
        ParametersFile_LogEntry("Minimum Number of Packets", m_No_of_Packets_Min)
    End Sub

#End Region

#Region "Reporting Maximum Number of Packets"

    Public Sub Report_MaximumNumberOfPackets(ByVal m_No_of_Packets_Max As String)
        Me.AddReportLogEntry("Maximum Number of Packets:".PadRight(ute.giNumOfSpaces) + m_No_of_Packets_Max, False)
        ParametersFile_LogEntry("Maximum Number of Packets", m_No_of_Packets_Max)
    End Sub

#End Region

#Region "Reporting Lower PER Limit"

    Public Sub Report_LowerPERLimit(ByVal m_Limit_PER_Min_Percent As String)
        Me.AddReportLogEntry("Lower PER Limit:".PadRight(ute.giNumOfSpaces) + m_Limit_PER_Min_Percent + "%", False)
        ParametersFile_LogEntry("Lower PER Limit", m_Limit_PER_Min_Percent)
    End Sub

#End Region

#Region "Reporting Upper PER Limit"

    Public Sub Report_UpperPERLimit(ByVal m_Limit_PER_Max_Percent As String)
        Me.AddReportLogEntry("Upper PER Limit:".PadRight(ute.giNumOfSpaces) + m_Limit_PER_Max_Percent + "%", False)
        ParametersFile_LogEntry("Upper PER Limit", m_Limit_PER_Max_Percent)
    End Sub

#End Region

#Region "Reporting Number of Iterations"

    Public Sub Report_NumberOfIterations(ByVal m_No_of_Iterations As String)
        Me.AddReportLogEntry("Number of Iterations:".PadRight(ute.giNumOfSpaces) + m_No_of_Iterations, False)
        ParametersFile_LogEntry("Number of Iterations", m_No_of_Iterations)
    End Sub

#End Region

    Private Function GetOperatorName() As String
        Dim filename As String = "C:\Temp\UserName.xml"
        Try
            If System.IO.File.Exists(filename) Then
                Dim userData = XElement.Load(filename)
                Return userData.DescendantsAndSelf("UserName").Value
            End If
        Catch ex As Exception
            AddDetailLogEntry("Regarding opening " & filename & ", there was this exception: " & Environment.NewLine & ex.ToString())
        End Try

        Return ""
    End Function
#End Region

#End Region ' Local members, implementing local abstract methods from the base class

End Class
