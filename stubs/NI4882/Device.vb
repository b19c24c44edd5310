' Stands in for National Instruments' NI-488.2 .NET library (NationalInstruments.NI4882), which
' reaches an instrument over a GPIB bus. There is no bus here: each Device is a plain IEEE 488.2
' instrument of its own. It answers *IDN? with its address, *OPC? with 1 and any other query
' with 0, and reading with no answer pending times out after IOTimeout.

Namespace NationalInstruments.NI4882

    ''' <summary>
    ''' I/O timeout of a device. The names are read back by the callers (ToString("g")) and must
    ''' stay as they are.
    ''' </summary>
    Public Enum TimeoutValue
        None = 0
        T10us = 1
        T30us = 2
        T100us = 3
        T300us = 4
        T1ms = 5
        T3ms = 6
        T10ms = 7
        T30ms = 8
        T100ms = 9
        T300ms = 10
        T1s = 11
        T3s = 12
        T10s = 13
        T30s = 14
        T100s = 15
        T300s = 16
        T1000s = 17
    End Enum

    ''' <summary>
    ''' One device on a GPIB board, at a primary and secondary address.
    ''' </summary>
    Public Class Device
        Private ReadOnly mAddress As String
        ''' <summary>
        ''' The answers written by the instrument and not yet read, each ending in a line feed.
        ''' </summary>
        Private mOutput As String = ""
        Private ReadOnly mLock As New Object

        Public Property IOTimeout As TimeoutValue = TimeoutValue.T10s
        ''' <summary>
        ''' The most characters one ReadString returns; the rest of an answer stays for the next read.
        ''' </summary>
        Public Property DefaultBufferSize As Integer = 1024

        Public Sub New(ByVal boardNumber As Integer, ByVal primaryAddress As Byte, ByVal secondaryAddress As Byte)
            mAddress = "GPIB" & boardNumber & "::" & primaryAddress & "::" & secondaryAddress
        End Sub

        ''' <summary>
        ''' Program message units are separated by ';'. The answers to the queries of one message
        ''' are joined by ';' and end in one line feed.
        ''' </summary>
        Public Sub Write(ByVal data As String)
            Dim answers As New List(Of String)
            For Each command As String In data.Split(";"c)
                command = command.Trim().ToUpperInvariant()
                If command = "*IDN?" Then
                    answers.Add("Simulated," & mAddress & ",0,1.0")
                ElseIf command = "*OPC?" Then
                    answers.Add("1")
                ElseIf command.Contains("?") Then
                    answers.Add("0")
                End If
            Next
            If answers.Count = 0 Then Return
            SyncLock mLock
                mOutput &= String.Join(";", answers) & vbLf
                Threading.Monitor.PulseAll(mLock)
            End SyncLock
        End Sub

        Public Sub Write(ByVal data As Byte())
            Write(Text.Encoding.ASCII.GetString(data))
        End Sub

        Public Function ReadString() As String
            Return Take(DefaultBufferSize)
        End Function

        Public Function ReadByteArray(ByVal count As Integer) As Byte()
            Return Text.Encoding.ASCII.GetBytes(Take(count))
        End Function

        ''' <summary>
        ''' Drops any answer not yet read.
        ''' </summary>
        Public Sub Reset()
            SyncLock mLock
                mOutput = ""
            End SyncLock
        End Sub

        ''' <summary>
        ''' Device clear: drops any answer not yet read.
        ''' </summary>
        Public Sub Clear()
            Reset()
        End Sub

        ''' <summary>
        ''' The simulated instrument has no front panel, so there is nothing to hand back.
        ''' </summary>
        Public Sub GoToLocal()
        End Sub

        Private Function Take(ByVal count As Integer) As String
            SyncLock mLock
                If mOutput.Length = 0 Then Threading.Monitor.Wait(mLock, Milliseconds(IOTimeout))
                If mOutput.Length = 0 Then Throw New TimeoutException("Timeout: " & mAddress & " sent no data within " & IOTimeout.ToString())
                Dim part As String = mOutput.Substring(0, Math.Min(count, mOutput.Length))
                mOutput = mOutput.Substring(part.Length)
                Return part
            End SyncLock
        End Function

        ''' <summary>
        ''' The time a name stands for: "T300ms" is 300 ms, "T10us" rounds down to 0 ms. None waits without end.
        ''' </summary>
        Private Shared Function Milliseconds(ByVal timeout As TimeoutValue) As Integer
            If timeout = TimeoutValue.None Then Return Threading.Timeout.Infinite
            Dim name As String = timeout.ToString()
            Dim digits As String = New String(name.Skip(1).TakeWhile(AddressOf Char.IsDigit).ToArray())
            Select Case name.Substring(1 + digits.Length)
                Case "us" : Return CInt(digits) \ 1000
                Case "ms" : Return CInt(digits)
                Case Else : Return CInt(digits) * 1000
            End Select
        End Function
    End Class

End Namespace
