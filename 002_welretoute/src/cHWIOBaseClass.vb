Partial Public MustInherit Class cHWIOBaseClass

#Region "GPIB DECLARATIONS"
    Protected GpibDevice As NationalInstruments.NI4882.Device
    ''' <summary>
    ''' Shared, so this switches logging for every instrument at once.
    ''' </summary>
    Public Shared SaveGPIBLog As Boolean = True

#End Region

#Region "TCP/IP Comms Variables"
    Protected testVariable As Integer
    Private clientSocket As Net.Sockets.Socket
    Protected myConfiguration As String
    Protected myRFPortConfiguration As String
    Protected myIOConfig As InstrumentIOConfigurationTypes
    Protected myGpibAddress As Integer

    Protected myTCPIPAddress As String
    Protected myTCPIP_BufferSize As Integer = myTCPIP_DefaultBufferSize
    Protected Const myTCPIP_DefaultBufferSize As Integer = 1024      'give it a large buffer.
    Private ASCCI As New System.Text.ASCIIEncoding()
    Protected m_VisaInstrument As InstrumentDrivers.rscmw

    ' Indicates whether or not this instrument I/O interface was initialized successfully
    Protected mbInitialized As Boolean

    'IO connection maintenance.
    Protected curr_IOtimeout As String

    ' Class common strings
    Protected Const NOT_INITIALIZED As String = "Interface not initialized."
    Protected Const OUT_OF_RANGE As String = "Parameter value out of range."
    Protected Const ALREADY_INITIALIZED As String = "Instrument interface is already initialized."

    Public MustOverride ReadOnly Property SupportedIO() As InstrumentIOConfigurationTypes
    Public MustOverride ReadOnly Property DeviceName As String

#End Region
    ''' <summary>
    ''' Function to initialize this base class
    ''' </summary>
    ''' <returns>Boolean value indicating success/failure of initialization</returns>
    ''' <remarks>This is a wrapper that will call the appropriate communication initialization functions. Functional 
    ''' classes will override this by defining their own initialization, NOT calling the base class initialization function.
    ''' </remarks>
    Protected Overloads Function Base_Initialize(ByRef ErrorString As String) As Boolean
        ' A secondary address of 0 is still offset to 96 in the GPIB initializer.
        Return Base_Initialize(ErrorString, 0)
    End Function

    Protected Overloads Function Base_Initialize(ByRef ErrorString As String, ByVal SecondaryAddress As Integer) As Boolean
        If myIOConfig = InstrumentIOConfigurationTypes.GPIB Then
            Return Base_GPIBInitialize(ErrorString, SecondaryAddress)
        ElseIf myIOConfig = InstrumentIOConfigurationTypes.TCPIP Then
            Return Base_TCPIP_Initialize(ErrorString)
        End If
    End Function

    ''' <summary>
    ''' Function to initialize the GPIB communication of this base class
    ''' </summary>
    ''' <returns>Boolean value indicating success/failure of initialization</returns>
    Protected Overloads Function Base_GPIBInitialize(ByRef ErrorString As String, ByVal SecondaryAddress As Integer) As Boolean

        Dim IDNString As String = ""
        ' Secondary addresses are passed to NI-488.2 as 96 plus the number, so 0 becomes 96 and 2
        ' becomes 98. The same offset is used in the no-reset initializer.
        Dim secondaryAddress_r As Integer = 96 + SecondaryAddress
        Try
            'Using the default NI implementation for the init of GPIB device.
            GpibDevice = New NationalInstruments.NI4882.Device(0, myGpibAddress, secondaryAddress_r)
            ' This must be set before the first write, because Base_WriteToInstrument refuses to
            ' send anything while mbInitialized is False.
            mbInitialized = True

            'Test for connection by asking the device to identify itself. A write or read that fails
            ' fails the initialization.
            If Not Me.Base_WriteToInstrument("*cls;*idn?", ErrorString) Then Throw New Exception(ErrorString)

            'Read the response.
            If Not Me.Base_ReadFromInstrument(IDNString, ErrorString) Then Throw New Exception(ErrorString)

            If Not Me.Base_WriteToInstrument("*RST;*OPC?", ErrorString) Then Throw New Exception(ErrorString)
            If Not Me.Base_ReadFromInstrument(IDNString, ErrorString) Then Throw New Exception(ErrorString)

        Catch ex As InvalidCastException
            mbInitialized = False
            ErrorString = ex.ToString
            Return False
        Catch ex As Exception
            mbInitialized = False
            ErrorString = "Error: " & ex.Message & " : " & DeviceName & " at primary address " & myGpibAddress.ToString & ", secondary address " & secondaryAddress_r.ToString
            Throw New Exception(ErrorString)
        End Try

        Return True
    End Function

#Region "TCPIP Comms"
    Private Function GenerateVISAConnectionString() As String
        ' This builds a VISA resource string of the form TCPIP0::address::inst0::INSTR, using the
        ' VXI-11 inst0 device.
        Return "TCPIP0::" & myTCPIPAddress & "::inst0::INSTR"
    End Function


    Protected Sub Base_TCPIP_LibraryCall()
        ' The driver is recreated whenever the interface is not marked initialized, even if an
        ' instance already exists. This is what lets the retry in Base_TCPIP_Initialize start from
        ' a fresh connection.
        If m_VisaInstrument Is Nothing Or mbInitialized = False Then
            m_VisaInstrument = Nothing
            m_VisaInstrument = New InstrumentDrivers.rscmw(GenerateVISAConnectionString, False, False)
        End If
    End Sub

    Protected Function Base_TCPIP_Initialize(ByRef ErrorString As String) As Boolean
        Base_TCPIP_LibraryCall()

        Dim IDNString As String = ""

        Try
            'Test for connection by asking the device to identify itself.
            Base_TCPIP_WriteToInstrument("*cls;*idn?", ErrorString)
            'Read the response.
            Base_TCPIP_ReadFromInstrument(IDNString, ErrorString)

            Base_TCPIP_WriteToInstrument("*RST;*OPC?", ErrorString)
            'Read the response.
            Me.Base_TCPIP_ReadFromInstrument(IDNString, ErrorString)

        Catch ex As Exception
            mbInitialized = False
            Base_TCPIP_LibraryCall()        'Clear the existing instance and create a new one.
            Base_TCPIP_WriteToInstrument("*cls;*idn?", ErrorString)
            Base_TCPIP_ReadFromInstrument(IDNString, ErrorString)
            Base_TCPIP_WriteToInstrument("*RST;*OPC?", ErrorString)
            Base_TCPIP_ReadFromInstrument(IDNString, ErrorString)
        End Try

        ' Success is judged only by ErrorString being empty. A caller that passes in a non-empty
        ' ErrorString gets False even if the instrument answered.
        If Not String.IsNullOrEmpty(ErrorString) Then Return False
        ' The TCPIP write and read calls do not check mbInitialized, so the handshake above runs
        ' before this flag is set.
        mbInitialized = True
        Return True

    End Function
#End Region

    ''' <summary>
    ''' Function to initialize this base class without resetting the instrument
    ''' </summary>
    ''' <returns>Boolean value indicating success/failure of initialization</returns>
    Protected Overloads Function Base_Initialize_no_Reset(ByRef ErrorString As String) As Boolean

        Return Base_Initialize_no_Reset(ErrorString, 0)

    End Function

    ''' <summary>
    ''' Function to initialize this base class without resetting the instrument
    ''' </summary>
    ''' <returns>Boolean value indicating success/failure of initialization</returns>
    Protected Overloads Function Base_Initialize_no_Reset(ByRef ErrorString As String, ByVal SecondaryAddress As Integer) As Boolean

        Dim IDNString As String = ""

        Try
            'Using the default NI implementation for the init of GPIB device.
            GpibDevice = New NationalInstruments.NI4882.Device(0, myGpibAddress, 96 + SecondaryAddress)
            ' Set before the first write, which is refused while the flag is False.
            mbInitialized = True

            'Test for connection by asking the device to identify itself.
            Me.Base_WriteToInstrument("*cls;*idn?")

            'Read the response; without one the interface stays uninitialized.
            mbInitialized = Me.Base_ReadFromInstrument(IDNString, ErrorString)

        Catch ex As InvalidCastException
            mbInitialized = False
            ErrorString = ex.ToString
            Return False
        End Try

        Return mbInitialized

    End Function

    Protected Function Base_IOTimeout_ReturnLast() As String
        Return curr_IOtimeout
    End Function

    ''' <summary>
    ''' The error text is discarded, so only the Boolean result is available to the caller.
    ''' </summary>
    Protected Overloads Function Base_IOTimeout(ByRef timeout As String) As Boolean
        Dim temp As String = ""
        Return Base_IOTimeout(timeout, temp)
    End Function


    Protected Property DefaultBufferSize() As Integer
        Get
            Return myTCPIP_BufferSize
        End Get
        Set(value As Integer)
            myTCPIP_BufferSize = value
            ' The size is always stored, and it is pushed to the GPIB device only in GPIB mode.
            ' This requires GpibDevice to exist at that point.
            If myIOConfig = InstrumentIOConfigurationTypes.GPIB Then GpibDevice.DefaultBufferSize = value
        End Set
    End Property

    Protected Overloads Function Base_IOTimeout(ByVal timeout As String, ByRef ErrorString As String) As Boolean

        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        Try
            ' The value is stored before the interface check, so Base_IOTimeout_ReturnLast reports
            ' it even for TCPIP, where nothing else is applied.
            curr_IOtimeout = timeout
            If myIOConfig = InstrumentIOConfigurationTypes.TCPIP Then
            ElseIf myIOConfig = InstrumentIOConfigurationTypes.GPIB Then
                ' These strings are the TimeoutValue member names. Any other string, including
                ' "None", selects TimeoutValue.None, which is no timeout.
                Select Case timeout  'GPIB Library uses terms that are too long to write in regular programs.
                    Case "T1000s"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T1000s
                    Case "T300s"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T300s
                    Case "T100s"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T100s
                    Case "T30s"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T30s
                    Case "T10s"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T10s
                    Case "T3s"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T3s
                    Case "T1s"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T1s
                    Case "T300ms"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T300ms
                    Case "T100ms"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T100ms
                    Case "T30ms"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T30ms
                    Case "T10ms"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T10ms
                    Case "T3ms"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T3ms
                    Case "T1ms"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T1ms
                    Case "T300us"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T300us
                    Case "T100us"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T100us
                    Case "T30us"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T30us
                    Case "T10us"
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T10us
                    Case Else
                        GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.None
                End Select
            End If
        Catch ex As InvalidCastException
            ErrorString = ex.Message
            Return False
        End Try
        Return True
    End Function

    Protected Overloads Function Base_Reset(ByRef ErrorString As String) As Boolean

        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        If myIOConfig = InstrumentIOConfigurationTypes.GPIB Then
            Try
                GpibDevice.Reset()
            Catch ex As InvalidCastException
                ErrorString = ex.Message
                Return False
            End Try
        End If

        Return True

    End Function

    Protected Function Base_Close(ByRef ErrorString As String) As Boolean

        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        If myIOConfig = InstrumentIOConfigurationTypes.GPIB Then
            ' The flag is cleared before closing, so the interface is treated as closed even if
            ' the close fails.
            mbInitialized = False
            Return Base_GPIBClose(ErrorString)
        ElseIf myIOConfig = InstrumentIOConfigurationTypes.TCPIP Then
            ' The TCPIP branch leaves mbInitialized and m_VisaInstrument as they were.
            ' Base_TCPIP_Close is the method that releases the driver.
            Return True
        End If
        Return True

    End Function

    Protected Overloads Function Base_GPIBClose(ByRef ErrorString As String) As Boolean

        Try
            'Disengage the Bus, and clear it.
            GpibDevice.Clear()
            ' Go-to-local needs the device, so it must run before the reference is dropped.
            Base_GoToLocal()
            GpibDevice = Nothing
            Return True
        Catch ex As InvalidCastException
            ErrorString = ex.Message
            Return False
        End Try

    End Function


    Protected Overridable Function Base_TCPIP_Close(ByRef ErrorString As String) As Boolean
        m_VisaInstrument = Nothing
        Return True
    End Function

    Public Function Base_SelfTest(ByRef ErrorString As String) As SelfTestResult

        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            Return SelfTestResult.strFAILED
        End If

        Try
            ' No timeout is set while the self-test runs. Afterwards the timeout is set to T10s,
            ' not to whatever it was before.
            Base_IOTimeout(NationalInstruments.NI4882.TimeoutValue.None.ToString("g"))
            Base_WriteToInstrument("*TST?;*OPC")

            Dim resp As String = Base_ReadFromInstrument()

            Base_IOTimeout(NationalInstruments.NI4882.TimeoutValue.T10s.ToString("g"))

            ' A reply of 0 means pass. A reply that cannot be converted throws
            ' InvalidCastException and is reported as FAILED.
            If CInt(resp) = 0 Then
                Return SelfTestResult.strPASSED
            Else
                Return SelfTestResult.strFAILED
            End If

        Catch ex As InvalidCastException
            ErrorString = ex.Message
            Return SelfTestResult.strFAILED
        End Try

    End Function

    Protected Function Base_Calibrate(ByRef ErrorString As String) As CalibrationResult

        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            Return CalibrationResult.crFAILED
        End If

        Try
            Base_IOTimeout(NationalInstruments.NI4882.TimeoutValue.None.ToString("g"))
            Base_WriteToInstrument("*CAL?;*OPC")

            Dim resp As String = Base_ReadFromInstrument()

            Base_IOTimeout(NationalInstruments.NI4882.TimeoutValue.T30s.ToString("g"))

            ' Only a result of 0 counts as pass; any other value is an error code. The timeout is
            ' then set to T30s, regardless of its earlier value.
            If CInt(resp) = 0 Then
                Return CalibrationResult.crPASSED
            Else
                Return CalibrationResult.crFAILED
            End If

        Catch ex As InvalidCastException
            ErrorString = ex.Message
            Return CalibrationResult.crFAILED
        End Try

    End Function

    Protected Overridable Overloads Function WriteGpib(ByVal CommandString As String) As String
        Dim Response As String = ""
        WriteGpib(CommandString, Response, 100)
        Return Response
    End Function

    Protected Overridable Overloads Function WriteGpib(ByVal CommandString As String, ByRef Response As String) As Boolean
        ' The three-argument overload, with a 100 ms wait.
        Return WriteGpib(CommandString, Response, 100)
    End Function

    Protected Overloads Function WriteGpib(ByVal CommandString As String, ByRef Response As String, ByVal WaitAfterWriteMs As Integer) As Boolean
        Dim ErrorString As String = ""
        Dim ReadString As String = ""
        Dim WriteStatus As Boolean = False


        Try
            Try
                WriteStatus = Me.Base_WriteToInstrument(CommandString, ErrorString)
            Catch ex As Runtime.InteropServices.ExternalException
                ' An ExternalException from the bus gets one retry after roughly 150 ms. A second
                ' failure reaches the outer Catch and is rethrown with DeviceName in front.
                JitterTimeout(150)
                WriteStatus = Me.Base_WriteToInstrument(CommandString, ErrorString)
            End Try

            If Not WriteStatus Then
                ReadString = ErrorString
            Else
                'TCPIP Needs to wait for Response after write. most times it is already here - but some times it goes out to lunch.
                'For most commands like RST, CLS, etc it is not necessary to wait at all. So only express for those operations that do commands that we know takes some time.
                'For TCPIP instrument, we always want to wait just for response to come before issuing the next command.
                'WaitAfterWriteMs is just the default wait time. gets called in for ALL writes.
                'Within read, there is an "extended" wait time that we can override for circumstances where the command execution at the other end takes a while. 
                'See Cell Power (reading each segment takes 0.3 seconds). 
                If myIOConfig = InstrumentIOConfigurationTypes.TCPIP Then JitterTimeout(WaitAfterWriteMs) Else JitterTimeout(0)

                ' Only commands containing "?" read a reply. All other commands leave Response
                ' empty and return the write status.
                If CommandString.Contains("?") Then
                    ' Extended read wait in seconds is Max(30, WaitAfterWriteMs * 0.3 / 1000), so
                    ' it only rises above 30 s for very long waits. The default 100 ms gives 0.03,
                    ' so 30 s; 200000 ms gives 60 s. The GPIB path ignores this value.
                    WriteStatus = Me.Base_ReadFromInstrument(ReadString, ErrorString, CInt(Math.Max(30, WaitAfterWriteMs * 0.3 / 1000)))
                    If Not WriteStatus Then ReadString = ErrorString
                    Response = ReadString
                    Return WriteStatus
                End If
            End If
            Response = ""
        Catch ex As InvalidCastException
            ' Every exception is rewrapped as a plain Exception prefixed with DeviceName, so
            ' callers cannot catch by the original type.
            Throw New Exception(DeviceName & ": " & ex.Message)
        Catch ex As Exception
            Throw New Exception(DeviceName & ": " & ex.Message)
        End Try

        Return WriteStatus
    End Function

    Protected Function Base_TCPIP_WriteToInstrument(ByVal WriteString As String, ByRef ErrorString As String) As Boolean
        ' A missing LF terminator is appended, so callers may pass commands with or without it.
        If Not WriteString.EndsWith(vbLf) Then WriteString = WriteString + vbLf
        'Write the command to the InstrumentDrivers.rscmw library
        Dim VisaStatus As Integer = 0 ' Initializing to "No Error".

        'Send the command.  Read data is handled separately in the read function.
        VisaStatus = m_VisaInstrument.WriteInstrData(WriteString)
        ' Negative VISA status values are errors. Zero and positive values are treated as success.
        If VisaStatus < 0 Then
            ErrorString = CInt(myIOConfig) & ": Error occurred writing to the instrument: " & WriteString
            Return False
        End If
        Return True
    End Function

    Protected Function Base_TCPIP_ReadFromInstrument(ByRef ReadBuffer As String, ByRef ErrorString As String) As Boolean
        ' The default extended wait is 45 seconds.
        Return Base_TCPIP_ReadFromInstrument(ReadBuffer, ErrorString, 45)
    End Function


    Protected Function Base_TCPIP_ReadFromInstrument(ByRef ReadBuffer As String, ByRef ErrorString As String, ByVal extendedWaitTimeS As Integer) As Boolean

        Dim retCount As UInteger = 0
        Dim VisaStatus As Integer = 0
        ' The deadline runs from entry, not from the last failed read.
        Dim maxWaitTime As Date = DateTime.Now.AddSeconds(extendedWaitTimeS)
        Try
            Do
                Try
                    Do
                        retCount = 0
                        Dim resp As New System.Text.StringBuilder(myTCPIP_BufferSize)
                        VisaStatus = m_VisaInstrument.ReadInstrData(myTCPIP_BufferSize, resp, retCount)

                        If VisaStatus < 0 Then
                            ErrorString = CInt(myIOConfig) & ": Error occurred reading from the instrument."
                            ' With nothing received the read failed; after a full buffer the reply
                            ' is already complete, as in the retry below.
                            If ReadBuffer.Length = 0 Then Return False
                        End If
                        ' A read that exactly fills the buffer may have more data waiting, so the
                        ' loop reads again. With 1024 bytes, a 2500-byte reply takes three reads:
                        ' 1024, 1024 and 452.
                        If myTCPIP_BufferSize = retCount Then
                            Me.RecordGPIBCommandLog_Read("Buffer Overflow occurred!")
                        End If
                        ' Data is appended to whatever ReadBuffer already held, and every LF is
                        ' removed.
                        ReadBuffer = ReadBuffer + resp.ToString(0, retCount).Replace(vbLf, "")
                    Loop While myTCPIP_BufferSize = retCount
                    Return True

                Catch ex As Exception
                    ' A failed read is retried every 2.5 s until the deadline, but only while
                    ' nothing has been received. Partial data counts as success, and an empty
                    ' buffer after the deadline rethrows.
                    If DateTime.Now < maxWaitTime And ReadBuffer.Length = 0 Then
                        'Try for "extended" wait period.
                        JitterTimeout(2500)
                    ElseIf ReadBuffer.Length <> 0 Then
                        'If we hit this block, it means that there was something in the buffer.  just keep it coming.
                        Return True
                    Else
                        Throw ex
                    End If
                End Try
            Loop
        Finally
            'This writes the log after a "Write".  If buffer length is zero, that means the command did nothing.
            If String.IsNullOrEmpty(ReadBuffer) Then
                Me.RecordGPIBCommandLog_Error("Timeout Reading Response.")
            Else
                Me.RecordGPIBCommandLog_Read(ReadBuffer)
            End If
        End Try
    End Function

#Region "Root write calls"
    Protected Function Base_WriteToInstrument(ByVal WriteString As String) As Boolean
        Dim ErrorString As String = ""
        Return Base_WriteToInstrument(WriteString, ErrorString)
    End Function
#End Region

    ' Although this is a public method, it is a core function, and should only be used by functional classes 
    ' when THERE IS NO OTHER OPTION
    Sub JitterTimeout(ByVal timeoutMS As Integer)
        Dim waituntil As Date
        waituntil = DateTime.Now.AddMilliseconds(timeoutMS)
        While DateTime.Now < waituntil
            ' The wait advances in 101 ms sleeps, so the real delay rounds up. 150 ms becomes
            ' about 202 ms, and 0 does not sleep at all.
            Threading.Thread.Sleep(101)
            'Loop until system time exceeds waituntil time.
        End While
    End Sub

    ''' <summary>
    ''' Dummy method to be overridden in derived classes if log function is desired
    ''' </summary>
    ''' <param name="WriteString"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub RecordGPIBCommandLog_Write(ByVal WriteString As String)

        ' CType of the enum to String writes the interface type as its number, not its name.
        If cHWIOBaseClass.SaveGPIBLog Then RecordGPIBLog(DeviceName, "Write", CType(myIOConfig, String) & ": " & WriteString)

    End Sub

    ''' <summary>
    ''' Dummy method to be overridden in derived classes if log function is desired
    ''' </summary>
    ''' <param name="ReadString"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub RecordGPIBCommandLog_Read(ByVal ReadString As String)

        If cHWIOBaseClass.SaveGPIBLog Then RecordGPIBLog(DeviceName, "Read", CType(myIOConfig, String) & ": " & ReadString)

    End Sub

    ''' <summary>
    ''' Dummy method to be overridden in derived classes if log function is desired
    ''' </summary>
    ''' <param name="ReadString"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub RecordGPIBCommandLog_Error(ByVal ReadString As String)

        If cHWIOBaseClass.SaveGPIBLog Then RecordGPIBLog(DeviceName, "Error", CType(myIOConfig, String) & ": " & ReadString)

    End Sub

    Protected Overridable Function Base_WriteToInstrument(ByVal WriteString As String, ByRef ErrorString As String) As Boolean
        ' Logging happens before the initialization check, so refused writes still appear in the
        ' log.
        RecordGPIBCommandLog_Write(WriteString)
        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            RecordGPIBCommandLog_Error(ErrorString)
            Return False
        End If
        If myIOConfig = InstrumentIOConfigurationTypes.GPIB Then
            Return Base_GPIBWriteToInstrument(WriteString, ErrorString)
        ElseIf myIOConfig = InstrumentIOConfigurationTypes.TCPIP Then
            Return Base_TCPIP_WriteToInstrument(WriteString, ErrorString)
        End If
        ' USB and other interface types return True without sending anything.
        Return True
    End Function

    Protected Function Base_GPIBWriteToInstrument(ByVal WriteString As String, ByRef ErrorString As String) As Boolean

        'Write the command
        Try
            GpibDevice.Write(WriteString)

            If WriteString.IndexOf("SWE") > -1 Then 'Check if command contains our stealthy versioning tag for the control software.
            End If

            Return True
        Catch ex As Exception
            ErrorString = ex.Message
            RecordGPIBCommandLog_Error(ErrorString)
            Return False
        End Try

    End Function

    Protected Overloads Function Base_Load_ValidateAddress(ByVal InstrumentIO As InstrumentIOConfigurationTypes, ByVal checkValue As String) As String
        Dim temp As Boolean = False
        Return (Base_Load_ValidateAddress(InstrumentIO, checkValue, temp))
    End Function

    Protected Overloads Function Base_Load_ValidateAddress(ByVal InstrumentIO As InstrumentIOConfigurationTypes, ByVal checkValue As String, ByRef invalidValuesPresent As Boolean) As String
        Select Case InstrumentIO
            Case InstrumentIOConfigurationTypes.GPIB
                Try
                    ' This takes the first run of digits anywhere in the string, so "ADDR12" gives
                    ' "12".
                    Dim regex As New System.Text.RegularExpressions.Regex("\d+")        'set objRegEx to new match that checks for single or double digits.
                    Dim match As System.Text.RegularExpressions.Match = regex.Match(checkValue) 'look for the first match
                    If match.Success Then                                                               ' If we find a match...
                        Return match.Value                                                              'return that match value (should be a 1 or 2 digit integer)
                    Else                                                                                'If we didn't find anything... Return "0".
                        invalidValuesPresent = True
                        Return "0"
                    End If
                Catch ex As ArgumentNullException                                                    'If we accidentally get handed a null value...
                    invalidValuesPresent = True
                    Return "0"
                End Try
            Case InstrumentIOConfigurationTypes.TCPIP
                Try
                    ' The pattern only checks for four dot-separated digit groups and does not
                    ' range-check them. Any other non-empty text is returned unchanged.
                    Dim regex As New System.Text.RegularExpressions.Regex("\d+\.\d+\.\d+\.\d+")   'set objRegEx to new match that checks for a dotted IP address.
                    Dim match As System.Text.RegularExpressions.Match = regex.Match(checkValue)    'look for the first match
                    If match.Success Then                                                               ' If we find a match...
                        Return match.Value                                                              'return that match value
                    ElseIf Not String.IsNullOrEmpty(checkValue) Then
                        Return checkValue
                    Else                                                                                'If we didn't find anything... Return "0.0.0.0".
                        invalidValuesPresent = True
                        Return "0.0.0.0"
                    End If

                Catch ex As ArgumentNullException                                                    'If we accidentally get handed a null value...
                    invalidValuesPresent = True
                    Return "0.0.0.0"
                End Try

            Case InstrumentIOConfigurationTypes.USB
                Return ""
            Case Else
                ' Invalid communication interface type specifier
                Return ""
        End Select
    End Function


#Region "Base Read/Write functions"
    Protected Sub Base_GoToLocal()

        If myIOConfig = InstrumentIOConfigurationTypes.GPIB Then
            'Delay before go to Local
            System.Threading.Thread.Sleep(500)
            GpibDevice.GoToLocal()
            'Delay, to ensure that we return from sub only when this instrument is done moving to local, 
            'otherwise another instrument may fail to locate this loop controller
            System.Threading.Thread.Sleep(500)
        End If

    End Sub

    Protected Overloads Function Base_ReadFromInstrument() As String
        'Read the response.
        Dim ReadBuffer As String = ""
        Dim ErrorString As String = ""
        Me.Base_ReadFromInstrument(ReadBuffer, ErrorString)
        Return ReadBuffer
    End Function

    Protected Function Base_QueryRWInstrument(ByVal CommandString As String, ByRef ErrorString As String) As String
        Dim VisaStatus As Integer = 0
        'Write the Query command to the InstrumentDrivers.rscmw library
        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            Return ""
        End If

        If CommandString.EndsWith(vbLf) Then
            ' Replace removes every LF in the command, not just the trailing one.
            CommandString = CommandString.Replace(vbLf, "")
        End If

        Dim RBuf As New System.Text.StringBuilder(myTCPIP_BufferSize)
        ' The query always goes through m_VisaInstrument, whatever myIOConfig is, so it needs the
        ' TCPIP driver instance.
        VisaStatus = m_VisaInstrument.QueryViString(CommandString, myTCPIP_BufferSize, RBuf)
        If VisaStatus < 0 Then
            ErrorString = CInt(myIOConfig) & ": Error occurred writing to the instrument: " & CommandString
            Throw New Exception("Error querying command to the instrument.")
        Else
            Return RBuf.ToString
        End If
    End Function

    Protected Overloads Function Base_ReadFromInstrument(ByRef ReadBuffer As String, ByRef ErrorString As String) As Boolean

        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        If myIOConfig = InstrumentIOConfigurationTypes.GPIB Then
            Return Base_GPIBReadFromInstrument(ReadBuffer, ErrorString)
        ElseIf myIOConfig = InstrumentIOConfigurationTypes.TCPIP Then
            Return Base_TCPIP_ReadFromInstrument(ReadBuffer, ErrorString)
        End If
        Return True

    End Function

    Protected Overloads Function Base_ReadFromInstrument(ByRef ReadBuffer As String, ByRef ErrorString As String, ByVal ExtendedWaitTimeS As Integer) As Boolean
        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If
        If myIOConfig = InstrumentIOConfigurationTypes.GPIB Then
            ' The GPIB path has no extended wait and always uses its own 4 second limit.
            Return Base_GPIBReadFromInstrument(ReadBuffer, ErrorString)
        ElseIf myIOConfig = InstrumentIOConfigurationTypes.TCPIP Then
            Return Base_TCPIP_ReadFromInstrument(ReadBuffer, ErrorString, ExtendedWaitTimeS)
        End If
        Return True
    End Function

    Protected Function Base_GPIBReadFromInstrument(ByRef ReadBuffer As String, ByRef ErrorString As String) As Boolean

        ReadBuffer = ""

        Try
            Dim readString As String
            ' GPIB reads repeat for up to 4 seconds until a chunk ends with LF. The LF is then
            ' stripped from the whole reply.
            Dim timeoutTime As DateTime = DateTime.Now.AddSeconds(4)
            Do
                readString = ""
                readString = GpibDevice.ReadString()
                ReadBuffer = ReadBuffer + readString
            Loop While (Not readString.EndsWith(vbLf)) And (timeoutTime > DateTime.Now)
            ReadBuffer = ReadBuffer.Replace(vbLf, "")
            RecordGPIBCommandLog_Read(ReadBuffer)
            Return True
        Catch ex As Exception
            ErrorString = ex.Message
            RecordGPIBCommandLog_Error(ErrorString)
            Return False
        End Try

    End Function

    Protected Overloads Function Base_SerialPollFromInstrument(ByRef ReadByte As Byte, ByRef ErrorString As String) As Boolean
        Return Me.Base_SerialPollFromInstrument(ReadByte, ErrorString, 10)
    End Function

    Protected Function Base_ReadByte(ByRef AByte As Byte, ByRef ErrorString As String) As Boolean
        Dim bytebuffer(0) As Byte

        If Not mbInitialized Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        Try
            bytebuffer = GpibDevice.ReadByteArray(1)
        Catch ex As InvalidCastException
            ErrorString = ex.Message
            Return False
        End Try
        ' ReadByteArray(1) is expected to return exactly one byte, and only the first element is
        ' used.
        AByte = bytebuffer(0)
        Return True
    End Function
#End Region

    Private Shared Function RecordGPIBLog(ByVal Instrument As String, ByVal Action As String, ByVal GpibString As String) As Boolean
        ' implement a log to file function for tracking GPIB Transmissions

        Try
            Dim objWriter As System.IO.StreamWriter
            ' All instances append to one shared file under gsStartPath, opening and closing it
            ' for every line.
            Dim logPath As String = System.IO.Path.Combine(gsStartPath, "LorroTro.BluetoothRFTestSolution.GPIB.Log.txt")

            objWriter = System.IO.File.AppendText(logPath)

            objWriter.WriteLine(DateTime.Now.ToString & ": " & Instrument & " - " & Action & " - " & GpibString)

            objWriter.Flush()
            objWriter.Close()
            objWriter = Nothing
        Catch ex As Exception
            ' Logging failures are swallowed, so instrument I/O never fails because of the log.
            Return False
        End Try

        Return True

    End Function

    Protected Sub SetTcpipAddress(ByVal InstrumentConfiguration As String)
        myConfiguration = Base_Load_ValidateAddress(InstrumentIOConfigurationTypes.TCPIP, InstrumentConfiguration)
        If Not myConfiguration.Equals("0.0.0.0") Then
            myTCPIPAddress = myConfiguration
        Else
            Throw New Exception("Error parsing the incoming TCPIP Address configuration string: " & myConfiguration)
        End If
    End Sub

    Protected Function isIOSupported(ByVal IOType As InstrumentIOConfigurationTypes) As Boolean
        Return (SupportedIO And IOType) = IOType
    End Function

End Class
