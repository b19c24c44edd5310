' Stands in for the Rohde & Schwarz CMW instrument driver .NET wrapper (InstrumentDrivers.rscmw),
' which opens a VISA session to the tester, here "TCPIP0::<ip>::inst0::INSTR". There is no
' session here: the resource is a plain IEEE 488.2 instrument of its own. It answers *IDN? with
' its resource name, *OPC? with 1 and any other query with 0. The functions return VISA status
' codes: 0 for success, negative for an error.

Namespace InstrumentDrivers

    Public Class rscmw
        Private Const VI_SUCCESS As Integer = 0
        ''' <summary>
        ''' VISA's timeout status, returned by a read with no answer pending.
        ''' </summary>
        Private Const VI_ERROR_TMO As Integer = &HBFFF0015

        Private ReadOnly mResourceName As String
        ''' <summary>
        ''' The answers not yet read, each ending in a line feed.
        ''' </summary>
        Private mOutput As String = ""

        ''' <summary>
        ''' idQuery and resetDevice ask for *IDN? and *RST on opening; neither leaves anything to
        ''' read or changes the simulated instrument.
        ''' </summary>
        Public Sub New(ByVal resourceName As String, ByVal idQuery As Boolean, ByVal resetDevice As Boolean)
            mResourceName = resourceName
        End Sub

        ''' <summary>
        ''' Program message units are separated by ';' and the message may end in a line feed. The
        ''' answers to the queries of one message are joined by ';' and end in one line feed.
        ''' </summary>
        Public Function WriteInstrData(ByVal data As String) As Integer
            Dim answers As New List(Of String)
            For Each command As String In data.TrimEnd(ChrW(10), ChrW(13)).Split(";"c)
                command = command.Trim().ToUpperInvariant()
                If command = "*IDN?" Then
                    answers.Add("Simulated," & mResourceName & ",0,1.0")
                ElseIf command = "*OPC?" Then
                    answers.Add("1")
                ElseIf command.Contains("?") Then
                    answers.Add("0")
                End If
            Next
            If answers.Count > 0 Then mOutput &= String.Join(";", answers) & vbLf
            Return VI_SUCCESS
        End Function

        ''' <summary>
        ''' Appends up to count characters of the pending answers to buffer; the rest stays for the
        ''' next read.
        ''' </summary>
        Public Function ReadInstrData(ByVal count As Integer, ByVal buffer As System.Text.StringBuilder, ByRef retCount As UInteger) As Integer
            retCount = 0
            If mOutput.Length = 0 Then Return VI_ERROR_TMO
            Dim part As String = mOutput.Substring(0, Math.Min(count, mOutput.Length))
            mOutput = mOutput.Substring(part.Length)
            buffer.Append(part)
            retCount = CUInt(part.Length)
            Return VI_SUCCESS
        End Function

        ''' <summary>
        ''' Writes command and appends its answer, without the ending line feed, to result.
        ''' </summary>
        Public Function QueryViString(ByVal command As String, ByVal bufferSize As Integer, ByVal result As System.Text.StringBuilder) As Integer
            WriteInstrData(command)
            Dim answer As New System.Text.StringBuilder
            Dim status As Integer = ReadInstrData(bufferSize, answer, 0UI)
            result.Append(answer.ToString().TrimEnd(ChrW(10)))
            Return status
        End Function
    End Class

End Namespace
