Imports System.Threading

''' <summary>
''' A sample test case built on TestCaseBase. For each channel it puts the OUT in LE direct TX
''' mode and ends that test, then in direct RX mode while the tester sends NumberOfPackets
''' packets (one every 625 µs), ends the test and reads the OUT's packet count. The packet error
''' rate of each channel goes into the result table and the graph; the verdict is PASS when every
''' channel stays within the PER limit for the packet length.
''' </summary>
Public Class SampleLETestCase
    Inherits TestCaseBase

    ''' <summary>
    ''' Step 1 hands these instruments to LoadTestInstruments and LoadPowerSupply, and step 4 hands
    ''' them to CloseInstruments. PS also drives the OUT preparation in step 2 and the OUT finish in
    ''' step 4.
    ''' </summary>
    Private SA As ISignalAnalyzer
    Private SG1 As ISignalGenerator
    Private SGH As ISignalGenerator
    Private SU As ISwitchUnit
    Private PM As IPowerMeter
    Private PS As IPowerSupply

    ''' <summary>
    ''' ReadParameters sets or resets this run state at step 0. m_channelIndex walks m_channels, one
    ''' entry for each pass of step 3, and m_failed becomes True once any channel fails.
    ''' </summary>
    Private m_channels As String()
    Private m_channelIndex As Integer
    Private m_packetLength As Integer
    Private m_numberOfPackets As Integer
    Private m_perLimit As Double
    Private m_failed As Boolean

    ''' <summary>
    ''' The defaults give three channels, a 37-byte payload and 1500 packets. ReadParameters falls
    ''' back to them when the test definition carries no parameter list.
    ''' </summary>
    Public Sub New()
        m_testCaseName = "LE-RCV-SAMPLE"
        m_testCaseDescription = "Sample: LE direct TX and RX mode, packet error rate per channel"
        m_testCaseVersion = "1.0"
        m_numberOfTestSteps = 4
        m_customParameterTypes = New String() {}
        NeededParameters = New Parameter() {
            NewParameter("Channels", "OUT frequencies in MHz, comma separated", ParameterType.ptSTRING, "2402,2440,2480"),
            NewParameter("PacketLength", "LE test packet payload length in bytes", ParameterType.ptINTEGER, 37),
            NewParameter("NumberOfPackets", "Packets the tester sends on each channel", ParameterType.ptINTEGER, 1500)}
    End Sub

    ''' <summary>
    ''' Every parameter built here is marked required.
    ''' </summary>
    Private Shared Function NewParameter(ByVal name As String, ByVal description As String, ByVal type As ParameterType, ByVal value As Object) As Parameter
        Dim p As New Parameter
        p.ParameterName = name
        p.ParameterDescription = description
        p.ParameterType = type
        p.ParameterValue = value
        p.ParameterRequired = True
        Return p
    End Function

    Private Sub ReadParameters()
        ' When the definition's list is Nothing, the constructor's defaults are read. Unknown
        ' names are ignored, and a name that is absent leaves the field as it was.
        For Each p As Parameter In If(m_testDefinition.Parameters, NeededParameters)
            Select Case p.ParameterName
                Case "Channels" : m_channels = CStr(p.ParameterValue).Split(","c)
                Case "PacketLength" : m_packetLength = CInt(p.ParameterValue)
                Case "NumberOfPackets" : m_numberOfPackets = CInt(p.ParameterValue)
            End Select
        Next
        ' The PER limit depends only on the payload length, so it must be computed after
        ' PacketLength is read.
        m_perLimit = calculatePERBasedOnPacketLength(m_packetLength)
        ' These resets make a repeated run start again at the first channel with no failure
        ' carried over.
        m_channelIndex = 0
        m_failed = False
    End Sub

    ''' <summary>
    ''' Step 0 must run before step 3, because step 3 needs the channels and the OUT parameters
    ''' loaded there. A failure throws instead of returning False.
    ''' </summary>
    Protected Overrides Function DoTestStep(ByVal TestStepIndex As Integer) As Boolean
        Select Case TestStepIndex
            Case 0
                ' Test system, parameters and OUT information.
                ReadParameters()
                AddTestSystemInformationToReport()
                Report_PacketType(fnParameter_Enum_to_string(bt_edr_base.PacketType.LE_Test))
                Report_PayloadPattern(fnParameter_Enum_to_string(Payload.PRBS9))
                Report_RxFreq(String.Join(", ", m_channels))
                Report_NumberOfPackets(CStr(m_numberOfPackets))
                Report_PERLimit(m_perLimit.ToString("0.0"))
                ' LoadOutFromXml fills m_OutParameters, which every later step sends to the OUT.
                LoadOutFromXml()
                AddOUTInformationToReportLog(gsOutCode, m_OutParameters, 0, m_packetLength)

            Case 1
                ' The instruments of the instrument configuration.
                Dim errorMessage As String = ""
                ' A loading failure throws, so no later step runs on a partial instrument set.
                If Not LoadTestInstruments(m_instrumentConfiguration, errorMessage, SA, SG1, m_BT, SU, PM, SGH) Then
                    Throw New InstrumentsException("ERROR: Loading instruments: failed " & errorMessage)
                End If
                If Not LoadPowerSupply(m_instrumentConfiguration, errorMessage, PS) Then
                    Throw New InstrumentsException(errorMessage)
                End If

            Case 2
                ' OUT preparation, result table and graph.
                m_OutParameters.TestType = bt_edr_base.TestType.Receiver
                ' TestType is set first so that the preparation sees a receiver test.
                If Not fnOUTTestPreparation(PS, m_OutParameters, bt_edr_base.BTTechnologyType.LE, bt_edr_base.PacketType.LE_Test) Then
                    Throw New OUTException("OUT: ERROR: LE test preparation: failed")
                End If
                InitTable()
                ' The header and unit rows define the five columns that each row in step 3 fills,
                ' in the same order.
                AddTableRow(New String() {"Frequency", "Sent", "Received", "PER", "Result"})
                AddTableHeaderUnit(New String() {"MHz", "packets", "packets", "%", ""})
                AddReportLogEntry(vbNewLine, False)
                AddTableHeaderToLog()
                InitGraph(m_perLimit)
                SetGraphTitle(DisplayTestCaseName & ": packet error rate")
                SetGraphAxisLable("Frequency [MHz]", "PER [%]")

            Case 3
                ' One channel a pass; m_Repeat holds the step until every channel is done.
                Dim frequency As Integer = CInt(m_channels(m_channelIndex))
                Dim packets As Integer = 0
                If Not fnPutLEOUTInDirectTXMode(m_OutParameters, bt_edr_base.PacketType.LE_Test, frequency, Payload.PRBS9, m_packetLength) Then
                    Throw New OUTException("OUT: ERROR: direct TX mode on " & frequency & " MHz: failed")
                End If
                ' Ending the TX test writes a count into packets, but the RX end below overwrites
                ' it, so only the RX count is used.
                If Not fnEndLETest(m_OutParameters, bt_edr_base.PacketType.LE_Test, packets) Then
                    Throw New OUTException("OUT: ERROR: ending the TX test: failed")
                End If
                If Not fnPutLEOUTInDirectRXMode(m_OutParameters, bt_edr_base.PacketType.LE_Test, frequency) Then
                    Throw New OUTException("OUT: ERROR: direct RX mode on " & frequency & " MHz: failed")
                End If
                ' This waits one 625 µs slot per packet. With 1500 packets, 937.5 ms rounds to 938
                ' ms.
                Thread.Sleep(CInt(m_numberOfPackets * 0.625))
                If Not fnEndLETest(m_OutParameters, bt_edr_base.PacketType.LE_Test, packets) Then
                    Throw New OUTException("OUT: ERROR: ending the RX test: failed")
                End If

                ' PER is (sent − received) × 100 / sent, kept at 0 or above. For example, 1500
                ' sent and 1485 received gives 1.00%. With NumberOfPackets 0 the result is NaN,
                ' and the comparison below then fails.
                Dim per As Double = Math.Max(0, (m_numberOfPackets - packets) * 100.0 / m_numberOfPackets)
                Dim passed As Boolean = per <= m_perLimit
                ' The second argument is True only for a failing row.
                AddTableRowAndLog(New String() {CStr(frequency), CStr(m_numberOfPackets), CStr(packets), per.ToString("0.00"), If(passed, "Pass", "Fail")}, Not passed)
                AddGraphValue(frequency, per)
                ParametersFile_LogEntry("PER at " & frequency & " MHz", per.ToString("0.00"))
                ' The Or keeps m_failed set, so one failing channel is enough for a FAIL verdict.
                m_failed = m_failed Or Not passed

                m_channelIndex += 1
                ' With three channels, m_Repeat is True after the first and second passes. After
                ' the third pass the index is 3 and m_Repeat is False, so the run moves on to step
                ' 4.
                m_Repeat = m_channelIndex < m_channels.Length

            Case 4
                ' Graph, verdict, OUT finish, instruments closed.
                TestChartCopyToClipboard()
                TestCaseVerdict = If(m_failed, bt_edr_base.Verdict.FAIL, bt_edr_base.Verdict.PASS)
                ' The OUT is finished while PS is still open, because the power supply is closed
                ' only afterwards.
                fnOUTTestFinish(PS, m_OutParameters, bt_edr_base.BTTechnologyType.LE)
                Dim errorString As String = ""
                ' A close failure is only logged in the detail log, so the verdict already set is
                ' kept.
                If Not CloseInstruments(errorString, SA, SG1, Nothing, m_BT, SU, SGH, PM) Then
                    AddDetailLogEntry(errorString)
                End If
                DirectCast(PS, IInstrumentBase).Close()
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Nothing is carried over from an earlier test case, so no setting is skipped.
    ''' </summary>
    Protected Overrides Sub SetSkiperFlags()
    End Sub

    ''' <summary>
    ''' The UN_SKIPABLE group goes with the empty SetSkiperFlags.
    ''' </summary>
    Public Overrides ReadOnly Property TestGroup As eTestGroupType
        Get
            Return eTestGroupType.UN_SKIPABLE
        End Get
    End Property

    ''' <summary>
    ''' There are no custom parameter types, so any index gives an empty label, an empty list and an
    ''' empty value.
    ''' </summary>
    Public Overrides Function GetCustomParameterLabel(ByVal Index As Integer) As String
        Return ""
    End Function

    Public Overrides Function GetCustomParameterStrings(ByVal Index As Integer) As String()
        Return New String() {}
    End Function

    Public Overrides Function GetCustomParameterValue(ByVal Index As Integer, ByVal Value As Integer) As String
        Return ""
    End Function

End Class
