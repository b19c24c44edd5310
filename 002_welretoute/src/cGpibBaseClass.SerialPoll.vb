Partial Public MustInherit Class cGpibBaseClass

    ''' <summary>
    ''' Asks for the status byte (*STB?) until the instrument answers or TimeoutSeconds have passed.
    ''' </summary>
    Protected Function Base_SerialPollFromInstrument(ByRef ReadByte As Byte, ByRef ErrorString As String, ByVal TimeoutSeconds As Integer) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(TimeoutSeconds)
        Do
            Dim answer As String = ""
            If Base_WriteToInstrument("*STB?", ErrorString) AndAlso Base_ReadFromInstrument(answer, ErrorString) Then
                ReadByte = CByte(Val(answer))
                Return True
            End If
            Threading.Thread.Sleep(100)
        Loop While DateTime.Now < deadline
        Return False
    End Function

End Class
