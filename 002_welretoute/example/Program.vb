Imports System.IO
Imports System.Threading

''' <summary>
''' The host test engine's part, on the console: "example run" runs the sample test case,
''' "example explorer" opens the Automation Explorer.
''' </summary>
Module Program

    Function Main(ByVal args As String()) As Integer
        Select Case If(args.Length > 0, args(0).ToLower(), "")
            Case "run"
                Return RunSample()
            Case "explorer"
                Return OpenExplorer()
            Case "rfpc"
                Return RunRFPathCompensation(args)
            Case Else
                Console.Error.WriteLine("usage: example run | explorer | rfpc [reference] [path ...]")
                Return 2
        End Select
    End Function

    ''' <summary>
    ''' Points the library's paths at data\ beside the exe (the data files ship there), so a run
    ''' needs no rights outside it. The OUT is "SampleOUT": its parameter file is
    ''' data\SampleOUT\SampleOUT.xml and its command file data\SampleOUTOutCommands.xml, copied
    ''' from the default command file data\OutCommands.xml when missing. The OUT command tree, whose
    ''' steps the links send, is loaded once (defaults built and saved on first use).
    ''' </summary>
    Private Sub ConfigureHost()
        Dim data As String = AppDomain.CurrentDomain.BaseDirectory & "data\"
        gsBaseFolder = data
        gsOutputPath = data
        gsCalFilePath = data & "Calibration\"
        gsTreeFolderPath = data & "Command Trees\"
        gsEdrErrorLogPath = data & "Logs\"
        gsInstrumentConfigurationPath = data
        gsBtcliConfigPath = data & Path.GetFileName(gsBtcliConfigPath)
        gsAdbConfigPath = data & Path.GetFileName(gsAdbConfigPath)
        gsSerialConfigPath = data & Path.GetFileName(gsSerialConfigPath)
        gsEmmiConfigPath = data & Path.GetFileName(gsEmmiConfigPath)
        gsSSH_ConfigPath = data & Path.GetFileName(gsSSH_ConfigPath)
        gsCSRUSB_ConfigPath = data & Path.GetFileName(gsCSRUSB_ConfigPath)
        gsCSRSPI_ConfigPath = data & Path.GetFileName(gsCSRSPI_ConfigPath)
        gsCSRUE_ConfigPath = data & Path.GetFileName(gsCSRUE_ConfigPath)
        gsOutCode = "SampleOUT"
        gsOutSample = ""
        gs_PowerClassLEStringOutput = "Class 1"     ' as SampleOUT.xml says (OutPowerClassLE_One)
        Dim outCommandFile As String = gsOutputPath & gsOutCode & gsOutSample & gsDefaultOutCmdFileName
        If Not File.Exists(outCommandFile) Then File.Copy(gsOutputPath & gsDefaultOutCmdFileName, outCommandFile)
        Tree_Interface.loadInterfaceTreeFromFile()
        gfChart = New cChartForm()
        gfChartCopy = New cChartForm()
    End Sub

    ''' <summary>
    ''' Opens the Automation Explorer as the host does: the dialog on the OUT command tree, modal.
    ''' </summary>
    Private Function OpenExplorer() As Integer
        ConfigureHost()
        Dim dialog As New cOUT_Command_Definition_Dialog(cOUT_Command_Definition_Dialog.HW_USB, False)
        dialog.ShowDialog()
        Return 0
    End Function

    ''' <summary>
    ''' Runs the sample test case as the host engine does. While it runs, a line "p" on standard
    ''' input pauses it, "r" resumes it and "a" aborts it.
    ''' </summary>
    Private Function RunSample() As Integer
        ConfigureHost()
        Dim configuration As cInstrumentConfiguration = DirectCast(LoadConfigurationFromXml(gsInstrumentConfigurationPath & gs_DefaultInstrumentConfigurationFile_Sim, GetType(cInstrumentConfiguration)), cInstrumentConfiguration)
        guActiveInstrumentConfiguration = configuration

        Dim ui As New ConsoleUserInterface(gsOutputPath & "Reports\")
        Dim testCase As New SampleLETestCase()
        AddHandler testCase.StateChanged, Sub(state As eState) Console.WriteLine("STATE: " & state.ToString())
        ui.TestCase = testCase
        testCase.UserInterface = ui
        testCase.InstrumentConfiguration = configuration
        testCase.TestDefinition = New cTestDefinition With {.TestName = testCase.TestCaseName, .TestDescription = testCase.TestCaseDescription,
                                                           .TestCaseFileName = "example.exe", .Parameters = testCase.ParameterList}

        Dim control As New Thread(Sub()
                                      Dim line As String = Console.ReadLine()
                                      Do While line IsNot Nothing
                                          Select Case line.Trim().ToLower()
                                              Case "p" : ui.PauseTestMethod()
                                              Case "r" : ui.ResumeTestMethod()
                                              Case "a" : ui.StopTestMethod()
                                          End Select
                                          line = Console.ReadLine()
                                      Loop
                                  End Sub)
        control.IsBackground = True
        control.Start()

        testCase.RunTestCase()
        Do While testCase.CurrentState <> eState.STOPPED
            Thread.Sleep(100)
        Loop

        ui.SaveLog(False)
        Console.WriteLine("State: " & testCase.CurrentState.ToString() & ", verdict: " & testCase.GetVerdictString(testCase.TestCaseVerdict))
        Console.WriteLine("Report: " & ui.ReportFile)
        Console.WriteLine("Parameters: " & gsOutputPath & "Parameters.txt")
        Return 0
    End Function

End Module
