Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization

''' <summary>
''' RF path compensation with the simulated bench. Only the SG path is measured: it takes about
''' 12 s (86 frequencies); the paths that use the Bluetooth tester's delay take minutes.
''' </summary>
<Collection("Instruments")>
Public Class RFPathCompensationTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own folder, named by a new GUID without dashes, so calibration files
    ''' written by one test never show up in another test's file checks.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rfpc-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Field initializers run before the constructor body, so this captures the three globals as
    ''' they were before the test changed them, and Dispose puts them back in the same order.
    ''' </summary>
    Private ReadOnly mGlobals As String() = {gsStartPath, gsCalFilePath, gsTestInstrumentPath}

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        gsStartPath = mFolder
        ' The trailing separator is needed because the tests build file names by plain
        ' concatenation, as in gsCalFilePath & "rfpc_00_sg.xml", while gsStartPath stays the bare
        ' folder.
        gsCalFilePath = mFolder & Path.DirectorySeparatorChar
        gsTestInstrumentPath = TestFolder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        gsStartPath = mGlobals(0)
        gsCalFilePath = mGlobals(1)
        gsTestInstrumentPath = mGlobals(2)
        ' The recursive delete also removes any rfpc_ files a compensation wrote.
        Directory.Delete(mFolder, True)
    End Sub

    ''' <summary>
    ''' The simulated instruments, with a switch unit whose paths lose lossDb, under a configuration
    ''' name of their own (under the simulation configuration's name nothing is written).
    ''' </summary>
    Private Shared Function SGOnly(lossDb As Double) As cRFPath_Compensation_Controller
        ' Every entry loads SimDll; only the switch unit's address carries the loss, e.g.
        ' SGOnly(0.5) gives "GPIB0::9::INSTR LOSS=0.5". The order matters: Instruments(3) is SG_H,
        ' and a test renames it by that index.
        guActiveInstrumentConfiguration = BenchConfiguration(BenchEntry("SA", SimDll, "GPIB0::20::INSTR"), BenchEntry("BT", SimDll, "127.0.0.1"),
            BenchEntry("SG_L", SimDll, "GPIB0::28::INSTR"), BenchEntry("SG_H", SimDll, "GPIB0::29::INSTR"),
            BenchEntry("SU", SimDll, "GPIB0::9::INSTR LOSS=" & lossDb), BenchEntry("PM", SimDll, "GPIB0::13::INSTR"))
        Dim rfpc As New cRFPath_Compensation_Controller(True)
        ' Deselects every path except SG, so Execute measures only the SG path.
        For Each path As RFPath In [Enum].GetValues(GetType(RFPath))
            rfpc(path).Selected = (path = RFPath.SG)
        Next
        Return rfpc
    End Function

    <Fact>
    Public Sub AMeasuredPathIsSavedAndReadBackOnTheNextStart()
        Dim rfpc = SGOnly(0.5), messages As New List(Of String)
        AddHandler rfpc.RFPath_Compensation_Execution_Message, Sub(m, r) messages.Add(m)
        ' The first window answered is the instructions dialog for path 00; its title is recorded
        ' as "type: title".
        Using answers As New DialogAnswers()
            rfpc.Execute(False)
            Assert.Equal("cRFPath_Compensation_Dialog1: RF Path Compensation : 00 - Signal Generator (SG)", answers.Answered(0))
        End Using
        Assert.Contains("Initialization of Power Meter (Simulated Power Meter (GPIB0::13::INSTR)): OK.", messages)
        Assert.True(File.Exists(gsCalFilePath & "rfpc_00_sg.xml"))

        ' A fresh controller reads the saved file back. The path reports OKAY but comes back
        ' unselected, and the loss at 2441 MHz is 0.5 dB to two decimals, the constant loss set on
        ' the switch unit.
        Dim again As New cRFPath_Compensation_Controller(True), loss As Double
        Assert.Equal(RFPath_Compensation_Error.OKAY, again.RFPath_Error(RFPath.SG))
        Assert.False(again(RFPath.SG).Selected)
        Assert.True(again.GetCompensationForCurrentRF(RFPath.SG, 2441, loss))
        Assert.Equal(0.5, loss, 2)
    End Sub

    <Fact>
    Public Sub CancelInTheInstructionsDialogAbortsWithoutWriting()
        Dim rfpc = SGOnly(0)
        Using answers As New DialogAnswers(DialogResult.Cancel)
            ' Cancel in the first dialog must set the aborted flag before anything is measured, so
            ' no rfpc_ file appears in the folder.
            rfpc.Execute(False)
        End Using
        Assert.True(rfpc.RFPath_Compensation_Aborted)
        Assert.Empty(Directory.GetFiles(mFolder, "rfpc_*"))
    End Sub

    <Fact>
    Public Sub WithoutTheHighFrequencyGeneratorItsPathsAreNotPerformed()
        Dim rfpc = SGOnly(0), messages As New List(Of String)
        ' With the fourth entry renamed, no instrument is named SG_H, so the high frequency
        ' generator cannot be loaded and path 09 is skipped with a warning.
        guActiveInstrumentConfiguration.Instruments(3).InstrumentName = "SG_H unused"    ' none configured
        rfpc(RFPath.SG).Selected = False
        rfpc(RFPath.SG_HIGH_DIRECT_OUT).Selected = True
        AddHandler rfpc.RFPath_Compensation_Execution_Message, Sub(m, r) messages.Add(m)
        Using answers As New DialogAnswers()
            rfpc.Execute(False)
            Assert.StartsWith("cRFPath_Compensation_Dialog1: RF Path Compensation : 09 - ", answers.Answered(0))
        End Using
        Assert.Contains("WARNING: Could not load High Frequency Signal Generator, Path Compensation for corresponding paths will not be performed!", messages)
        Assert.Empty(Directory.GetFiles(mFolder, "rfpc_*"))
    End Sub

    <Fact>
    Public Sub EachPathDependsOnThePathsItNamesOnly()
        For Each path In {RFPath.BT, RFPath.OUT_BT_A}
            Dim compensation As New cRFPath_Compensation With {._RFPath = path}
            compensation.Initialize_Default()
            ' For BT and OUT_BT_A, the text form of the dependencies must equal the dependency
            ' list joined with "; ".
            Assert.Equal(compensation.Dependencies_String, String.Join("; ", compensation.Dependencies.Select(Function(d) d.ToString())))
        Next
    End Sub

    <Fact>
    Public Sub ADeviationBeyondTheToleranceShowsTheErrorPopupAndAbortWritesNothing()
        ' The loss is one dB beyond gdPathComp_MaxRefDiff. The answers are OK to the instructions
        ' dialog and Cancel to the error popup, so the popup is the second window answered.
        Dim rfpc = SGOnly(gdPathComp_MaxRefDiff + 1)
        Using answers As New DialogAnswers(DialogResult.OK, DialogResult.Cancel)
            rfpc.Execute(False)
            Assert.StartsWith("cRFPath_Compensation_PopupDialog_Error: ", answers.Answered(1))
        End Using
        Assert.Equal(RFPath_Compensation_Progress.ABORTED, rfpc.RFPath_Progress(RFPath.SG))
        Assert.Empty(Directory.GetFiles(mFolder, "rfpc_*"))
    End Sub

    <Fact>
    Public Sub TestCasesReadTheOutToAnalyzerLossAtAFrequencyFromItsFileOnly()
        Dim tc As New LoaderCase(True, Nothing)
        ' No OUT_SA file exists yet in the fresh folder, so the lookup throws
        ' InstrumentsException.
        Assert.Throws(Of InstrumentsException)(Function() tc.fnGetLoss_OUT_SA(New cRFPath_Compensation_Controller(True), 2441))

        ' The file as a compensation writes it: -0.1 dB per MHz above 2400 MHz.
        Dim outSA As New cRFPath_Compensation With {._RFPath = RFPath.OUT_SA}
        outSA.Initialize_Default()
        outSA._CurrentDate = Now
        For i As Integer = 0 To outSA.Length - 1
            ' Worked value: at 2441 MHz the stored value is (2400 - 2441) / 10 = -4.1, and the
            ' assertion below expects 4.1 from the lookup, the stored value with its sign turned.
            outSA._RFPath_Compensation_Data(i).Current = (2400 - outSA._RFPath_Compensation_Data(i).Frequency) / 10
        Next
        Dim write = Sub()
                        ' Serializes with XmlSerializer to the compensation's own FileName, which
                        ' is where the lookup reads from.
                        Using writer As New StreamWriter(outSA.FileName)
                            Dim serializer As New XmlSerializer(GetType(cRFPath_Compensation))
                            serializer.Serialize(writer, outSA)
                        End Using
                    End Sub
        write()
        Assert.Equal(4.1, tc.fnGetLoss_OUT_SA(New cRFPath_Compensation_Controller(True), 2441), 6)

        ' A file of a narrower span (from 2410 MHz): its points are still read.
        outSA._RFPath_Compensation_Data = outSA._RFPath_Compensation_Data.Skip(10).ToArray()
        write()
        Assert.Equal(4.1, tc.fnGetLoss_OUT_SA(New cRFPath_Compensation_Controller(True), 2441), 6)
    End Sub
End Class
