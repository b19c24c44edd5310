Imports System.IO
Imports System.Threading
Imports WupiEngine

''' <summary>
''' A test case run as the host engine runs it (TestCaseBase.RunTestCase): what StartCurrentTestCase
''' writes and the graph it draws, the verdict each exception class of a step maps to, pause, resume
''' and abort. Alone: a run sets gsOutputPath and its end closes the shared OUT link helpers
''' (OnTestCaseEnd).
''' </summary>
<Collection("Test case runs")>
Public Class TestCaseTests
    Implements IDisposable

    ''' <summary>
    ''' The trailing separator lets the tests append "Parameters.txt" by concatenation; the GUID
    ''' keeps each test's output apart.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "tc-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    ''' <summary>
    ''' The previous gsOutputPath is kept here so Dispose can restore it before deleting the folder.
    ''' </summary>
    Private ReadOnly mOutputPath As String = gsOutputPath

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        gsOutputPath = mFolder
        ' A fresh chart form for each test; the graph test reads the C1Chart1 series from it after
        ' the run.
        gfChartCopy = New cChartForm()   ' the host's chart window
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        gsOutputPath = mOutputPath
        Directory.Delete(mFolder, True)
    End Sub

    ''' <summary>
    ''' Polls every 5 ms and fails the test after 10 s, so a run that never reaches the condition
    ''' cannot hang the suite.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim watch = Stopwatch.StartNew()
        Do Until condition()
            Assert.True(watch.ElapsedMilliseconds < 10000, "timed out")
            Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>
    ''' RunTestCase returns while the run goes on, so the report is read only once the state is
    ''' STOPPED.
    ''' </summary>
    Private Shared Function Run(ByVal tc As CountingCase) As String
        tc.RunTestCase()
        WaitFor(Function() tc.CurrentState = eState.STOPPED)
        Return tc.UI.Report.ToString()
    End Function

    <Fact>
    Public Sub TheHostRunsATestCaseToStoppedWithTheReportAndTheParametersFile()
        Dim tc As New CountingCase(3)
        Dim report = Run(tc)
        ' An uninterrupted run raises only two state changes: RUNNING, then STOPPED.
        Assert.Equal("RUNNING STOPPED", String.Join(" ", tc.States))
        ' The duration pattern 00:00:0\d requires the run to finish in under ten seconds.
        Assert.Matches("(?s)Test Started: .*Number of Packets: +3.*Final Verdict: PASS.*Test Completed: .*Test's Duration: 00:00:0\d", report)
        Dim parameters = File.ReadAllText(mFolder & "Parameters.txt")
        Assert.Matches("(?s)^Number of Packets: 3.*Packets counted: 3.*Final Verdict: PASS.*Test Completed: .*Test's Duration: 00:00:0\d", parameters)
        Dim graph = DirectCast(gfChartCopy.Controls("C1Chart1"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList
        ' Series 0 holds the count added in step 2, and series 1 holds the limit from
        ' InitGraph(mWanted); with 3 packets wanted, both are 3.
        Assert.Equal({3.0, 3.0}, {graph(0).Y(0), graph(1).Y(0)})   ' the count, and the limit line beside it
    End Sub

    ''' <summary>
    ''' The step fails a measurement (FAIL) and then throws: each class sets its verdict, except
    ''' EarlyExitException, which ends the run on the verdict already found.
    ''' </summary>
    <Theory>
    <InlineData(GetType(OUTException), "ERROR")>
    <InlineData(GetType(EMMIException), "ERROR")>
    <InlineData(GetType(RFPath_Compensation_Exception), "ERROR")>
    <InlineData(GetType(InstrumentsException), "ERROR")>
    <InlineData(GetType(InvalidOperationException), "ERROR")>
    <InlineData(GetType(CBTException), "INCONCLUSIVE")>
    <InlineData(GetType(USERCancelException), "INCONCLUSIVE")>
    <InlineData(GetType(USBLicenseExeption), "Not Applicable")>
    <InlineData(GetType(NotAppliccableException), "Not Applicable")>
    <InlineData(GetType(EarlyExitException), "FAIL")>
    Public Sub AnExceptionFromAStepEndsTheRunWithTheVerdictOfItsClass(ByVal type As Type, ByVal verdict As String)
        ' Each exception type must have a constructor that takes a single message string. The
        ' message then has to appear in the report ahead of the verdict.
        Dim tc As New CountingCase(3) With {.Throws = DirectCast(Activator.CreateInstance(type, "step 1 went wrong"), Exception)}
        Dim report = Run(tc)
        Assert.Equal(verdict, tc.GetVerdictString(tc.TestCaseVerdict))
        Assert.Matches("(?s)step 1 went wrong.*Final Verdict: " & verdict & ".*Test's Duration", report)
        ' The throw comes on the first pass of step 1, after the increment and before any repeat,
        ' so exactly one packet is counted.
        Assert.Equal(1, tc.Packets)
        Assert.Contains("Final Verdict: " & verdict, File.ReadAllText(mFolder & "Parameters.txt"))
    End Sub

    <Fact>
    Public Sub AMissingLicenceIsReportedAndShownWithTheProductCodes()
        Dim tc As New CountingCase(3) With {.Throws = New WupiException("no licence", {New License(1201), New License(1299)})}
        Dim report As String
        Using closer As New ModalCloser()
            report = Run(tc)
            ' The message box is shown from the run's thread, so ModalCloser, which scans the open
            ' forms of every thread, is what closes it.
            Assert.Equal({"MessageBoxForm: Error - No valid license exists for COUNT"}, closer.Closed)
        End Using
        Assert.Equal(bt_edr_base.Verdict.ERR, tc.TestCaseVerdict)
        Assert.Matches("(?s)A current license for COUNT \(Counts packets\) could not be found\..*product codes: \s+1201\s+1299.*no licence.*Final Verdict: ERROR", report)
    End Sub

    <Fact>
    Public Sub PauseHoldsTheRunAndResumeContinuesIt()
        Dim tc As New CountingCase(40)
        tc.RunTestCase()
        WaitFor(Function() tc.Packets > 0)
        Using closer As New ModalCloser()
            tc.PauseTestCase()
            ' Resuming this early must neither hold the run nor show any window.
            tc.ResumeTestCase()          ' before the thread reaches its safe point (SuspendRequested)
            Assert.Empty(closer.Closed)
        End Using
        Dim resumed = tc.Packets
        WaitFor(Function() tc.Packets > resumed)
        tc.PauseTestCase()
        ' Waits until the worker thread itself is suspended. Only then does an unchanged count
        ' over the next 100 ms prove that the run is held.
        WaitFor(Function() (tc.Worker.ThreadState And ThreadState.Suspended) <> 0)
        Dim held = tc.Packets
        Thread.Sleep(100)
        Assert.Equal(held, tc.Packets)
        Assert.Equal(eState.PAUSED, tc.CurrentState)
        tc.ResumeTestCase()
        WaitFor(Function() tc.CurrentState = eState.STOPPED)
        ' Each pause adds a PAUSED and a RUNNING, so two pauses give this sequence.
        Assert.Equal("RUNNING PAUSED RUNNING PAUSED RUNNING STOPPED", String.Join(" ", tc.States))
        Assert.Equal(40, tc.Packets)
        Assert.Equal(bt_edr_base.Verdict.PASS, tc.TestCaseVerdict)
    End Sub

    <Fact>
    Public Sub AbortEndsTheRunInconclusive()
        ' At 5 ms or more per packet, 2000 packets take at least 10 s, which leaves time to abort;
        ' the range 1 to 1999 shows the run stopped early.
        Dim tc As New CountingCase(2000)
        tc.RunTestCase()
        WaitFor(Function() tc.Packets > 0)
        tc.AbortTestCase()
        WaitFor(Function() tc.CurrentState = eState.STOPPED)
        Assert.InRange(tc.Packets, 1, 1999)
        Assert.Equal(bt_edr_base.Verdict.INCONCLUSIVE, tc.TestCaseVerdict)
        Assert.Contains("Final Verdict: INCONCLUSIVE", tc.UI.Report.ToString())
    End Sub
End Class

''' <summary>
''' Tests in this collection never run alongside each other, since each run sets gsOutputPath and
''' closes the shared link helpers at its end.
''' </summary>
<CollectionDefinition("Test case runs", DisableParallelization:=True)>
Public Class TestCaseRunsCollection
End Class

''' <summary>
''' A tiny test case: step 0 reports the number of packets the test definition asks for, step 1
''' counts one packet a pass (m_Repeat holds it) or, given Throws, fails and throws it, step 2
''' draws the count against the wanted number and sets the verdict from it.
''' </summary>
Friend Class CountingCase
    Inherits PlainTestCase
    Public ReadOnly UI As New ReportUI
    Public ReadOnly States As New List(Of eState)
    Public Throws As Exception
    Public Packets As Integer
    ''' <summary>
    ''' Set in step 0 so the pause test can wait on the run thread's ThreadState.
    ''' </summary>
    Public Worker As Thread
    Private mWanted As Integer

    Public Sub New(ByVal wanted As Integer)
        m_testCaseName = "COUNT"
        m_testCaseDescription = "Counts packets"
        m_numberOfTestSteps = 2
        ' Records every state change in order; the tests compare the whole sequence.
        AddHandler StateChanged, Sub(state) States.Add(state)
        UserInterface = UI
        InstrumentConfiguration = New cInstrumentConfiguration With {.InstrumentConfigurationFileName = "None.xml"}
        ' NumberOfPackets is the only parameter; step 0 reads it back by index 0 with CInt.
        TestDefinition = New cTestDefinition With {.TestName = "COUNT", .Parameters = {New Parameter With {.ParameterName = "NumberOfPackets", .ParameterValue = wanted}}}
    End Sub

    Protected Overrides Function DoTestStep(ByVal TestStepIndex As Integer) As Boolean
        Select Case TestStepIndex
            Case 0
                Worker = Thread.CurrentThread
                mWanted = CInt(m_testDefinition.Parameters(0).ParameterValue)
                Report_NumberOfPackets(CStr(mWanted))
            Case 1
                Packets += 1
                If Throws IsNot Nothing Then
                    ' FAIL is set before throwing, so EarlyExitException, which keeps the verdict
                    ' already found, ends the run as FAIL.
                    TestCaseVerdict = bt_edr_base.Verdict.FAIL
                    Throw Throws
                End If
                Thread.Sleep(5)
                ' With 3 wanted, passes end with Packets at 1, 2 and 3; m_Repeat is True after the
                ' first two and False after the third, so step 1 runs three times.
                m_Repeat = Packets < mWanted
            Case 2
                InitGraph(mWanted)
                AddGraphValue(1, Packets)
                ParametersFile_LogEntry("Packets counted", CStr(Packets))
                ' The verdict depends only on whether the count reached the wanted number exactly.
                TestCaseVerdict = If(Packets = mWanted, bt_edr_base.Verdict.PASS, bt_edr_base.Verdict.FAIL)
        End Select
        Return True
    End Function
End Class
