' Provides shared GPIB plumbing for instrument classes through an NI-488.2 Device on board 0. An
' Initialize method builds the device from the primary address and secondary offset, queries
' identification, and sets mbInitialized. Every other method except Base_GoToLocal and
' RecordGPIBLog checks that flag first. Base_Close clears the flag and releases the device, so
' Initialize must run again before further I/O. The string write methods append each command to a
' per-instrument log file when the shared SaveGPIBLog switch is on.
Option Strict Off
Option Explicit On

Imports NationalInstruments.NI4882
Partial Public MustInherit Class cGpibBaseClass
    ''' <summary>
    ''' Created by Base_Initialize or Base_Initialize_no_Reset and set back to Nothing by
    ''' Base_Close. All I/O in this class goes through it.
    ''' </summary>
    Protected GpibDevice As NationalInstruments.NI4882.Device
    Protected testVariable As Integer
    ''' <summary>
    ''' GPIB primary address, set by the derived class before initializing. It is cast to Byte when
    ''' the Device is built, so it must fit in 0 to 255.
    ''' </summary>
    Protected myGpibAddress As Integer
    ''' <summary>
    ''' Gate checked by nearly every method. It is true only between a successful Initialize and
    ''' Base_Close.
    ''' </summary>
    Protected mbInitialized As Boolean
    Protected Const NOT_INITIALIZED As String = "Interface not initialized."
    Protected Const OUT_OF_RANGE As String = "Parameter value out of range."
    Protected Const ALREADY_INITIALIZED As String = "Instrument interface is already initialized."
    ''' <summary>
    ''' Used as the log file name in RecordGPIBLog and in the initialization error text.
    ''' </summary>
    Public MustOverride ReadOnly Property DeviceName() As String
    ''' <summary>
    ''' Shared by every instrument instance, so turning it on logs string writes for all devices at
    ''' once.
    ''' </summary>
    Public Shared SaveGPIBLog As Boolean = False

#Region "Common functions"


    Protected Function Base_Initialize(ByRef ErrorString As String) As Boolean
        Return Base_Initialize(ErrorString, 0)
    End Function
    ''' <summary>
    ''' Secondary addresses are sent in GPIB form as &amp;H60 plus the offset. For example, offset 2
    ''' gives &amp;H62 (98), and offset 0 gives &amp;H60.
    ''' </summary>
    Protected Function Base_Initialize(ByRef ErrorString As String, ByVal SecondaryAddress As Integer) As Boolean

        Dim bufferRead As String
        Dim mySecondaryAddress As Integer

        mySecondaryAddress = &H60 + SecondaryAddress

        Try
            GpibDevice = New Device(0, CType(myGpibAddress, Byte), CType(mySecondaryAddress, Byte))
            ' Gets the device identification
            GpibDevice.Write("*cls;*idn?")
            ' Reads the *IDN? reply, mainly so the answer does not stay in the output queue. The
            ' value itself is not kept.
            bufferRead = GpibDevice.ReadString()

            ' The reply to *OPC? arrives only after the reset finishes, so this read makes the
            ' method wait for the reset to complete.
            GpibDevice.Write("*RST;*OPC?")
            bufferRead = GpibDevice.ReadString()
        Catch ex As InvalidCastException
            ErrorString = ex.ToString()
            Return False
        Catch ex As Exception
            ' Any exception other than a cast error is not returned as False. It is rethrown with
            ' the device name and both addresses in the message, and ErrorString also holds that
            ' text.
            ErrorString = "Error: " & ex.Message & " : " & DeviceName & " at primary address " & myGpibAddress.ToString & ", secondary address " & mySecondaryAddress.ToString()
            Throw New Exception(ErrorString)
        End Try

        mbInitialized = True

        Return True

    End Function

    Protected Function Base_Initialize_no_Reset(ByRef ErrorString As String) As Boolean
        Return Base_Initialize_no_Reset(ErrorString, 0)
    End Function
    ''' <summary>
    ''' Same as Base_Initialize but without the *RST step, so the instrument keeps its current
    ''' settings. Only cast errors are caught here.
    ''' </summary>
    Protected Function Base_Initialize_no_Reset(ByRef ErrorString As String, ByVal SecondaryAddress As Integer) As Boolean

        Dim bufferRead As String

        Try
            GpibDevice = New Device(0, CType(myGpibAddress, Byte), CType(&H60 + SecondaryAddress, Byte))
            ' Gets the device identification
            GpibDevice.Write("*cls;*idn?")
            bufferRead = GpibDevice.ReadString()
        Catch ex As InvalidCastException
            ErrorString = ex.ToString()
            Return False
        End Try

        mbInitialized = True

        Return True

    End Function


    Protected Function Base_IOTimeout(ByRef timeout As String, ByRef ErrorString As String) As Boolean
        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        Try
            ' The key must match the enum member name exactly. "T3s" selects TimeoutValue.T3s,
            ' while any other text, such as "3s" or "", selects None, which means no timeout.
            Select Case timeout
                Case "T10us"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T10us
                Case "T30us"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T30us
                Case "T100us"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T100us
                Case "T300us"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T300us
                Case "T1ms"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T1ms
                Case "T3ms"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T3ms
                Case "T10ms"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T10ms
                Case "T30ms"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T30ms
                Case "T100ms"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T100ms
                Case "T300ms"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T300ms
                Case "T1s"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T1s
                Case "T3s"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T3s
                Case "T10s"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T10s
                Case "T30s"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T30s
                Case "T100s"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T100s
                Case "T300s"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T300s
                Case "T1000s"
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T1000s
                Case Else
                    GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.None
            End Select
        Catch ex As InvalidCastException
            ErrorString = ex.Message()
            Return False
        End Try

        Return True

    End Function

    Protected Function Base_Reset(ByRef ErrorString As String) As Boolean
        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        Try
            GpibDevice.Reset()
        Catch ex As InvalidCastException
            ErrorString = ex.Message
            Return False
        End Try
        Return True
    End Function

    Protected Function Base_Close(ByRef ErrorString As String) As Boolean
        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        Try
            ' Clears the device and then returns it to local front-panel control before the
            ' reference is dropped.
            GpibDevice.Clear()
            GpibDevice.GoToLocal()
        Catch ex As InvalidCastException
            ErrorString = ex.Message
            Return False
        End Try
        mbInitialized = False
        GpibDevice = Nothing
        Return True

    End Function
    ''' <summary>
    ''' Self-test can take an unknown time, so the timeout is turned off for the query. Afterwards
    ''' it is set to T10s no matter what it was before.
    ''' </summary>
    Public Function Base_SelfTest(ByRef ErrorString As String) As SelfTestResult
        Dim response As String

        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return SelfTestResult.strFAILED
        End If

        Try
            GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.None
            GpibDevice.Write("*TST?;*OPC")
            response = GpibDevice.ReadString
            GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T10s
        Catch ex As InvalidCastException
            ErrorString = ex.Message
            Return SelfTestResult.strFAILED
        End Try

        ' A reply such as "0" followed by a line feed converts to 0 and passes. Any other number
        ' is treated as a failure code.
        If CInt(response) = 0 Then
            Return SelfTestResult.strPASSED
        Else
            Return SelfTestResult.strFAILED
        End If
    End Function
    Protected Function Base_Calibrate(ByRef ErrorString As String) As CalibrationResult
        Dim response As String

        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return CalibrationResult.crFAILED
        End If

        ' Calibration also runs with no timeout, and afterwards the timeout is left at T100s
        ' rather than its earlier value.
        Try
            GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.None

            GpibDevice.Write("*CAL?;*OPC")
            response = GpibDevice.ReadString
            GpibDevice.IOTimeout = NationalInstruments.NI4882.TimeoutValue.T100s
        Catch ex As InvalidCastException
            ErrorString = ex.Message
            Return CalibrationResult.crFAILED
        End Try

        ' Only 0 counts as a pass; any other value is an error code.
        If CInt(response) = 0 Then
            Return CalibrationResult.crPASSED
        Else
            Return CalibrationResult.crFAILED
        End If
    End Function

    Protected Function Base_WriteToInstrument(ByVal WriteBytes() As Byte, ByRef ErrorString As String) As Boolean
        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        Try
            GpibDevice.Write(WriteBytes)
        Catch ex As InvalidCastException
            ErrorString = ex.Message()
            Return False
        End Try

        Return True

    End Function

    Protected Function Base_WriteToInstrument(ByVal WriteString As String, ByRef ErrorString As String) As Boolean
        ' Logging happens before the initialization check, so commands are logged even when the
        ' call then fails with NOT_INITIALIZED.
        If SaveGPIBLog Then
            RecordGPIBLog(WriteString, DeviceName)
        End If

        Dim bufferRead As String
        Dim twoway As Boolean = False
        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        ' A reply is read only when the command ends with ";*OPC?". For example, "*RST;*OPC?" is
        ' 10 characters with that suffix, so its reply is read and discarded. Strings shorter than
        ' 5 characters never read.
        If Len(WriteString) < 5 Then
            twoway = False
        ElseIf Right(WriteString, 6) = ";*OPC?" Then
            twoway = True
        End If

        Try
            GpibDevice.Write(WriteString)

            If WriteString.IndexOf("SWE") > -1 Then
            End If


            If twoway Then
                ' Reading the *OPC? answer blocks until the instrument finishes the command and
                ' also leaves the output queue empty for the next query.
                bufferRead = GpibDevice.ReadString()
            End If
        Catch ex As InvalidCastException
            ErrorString = ex.Message()
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Has no initialization check, so GpibDevice must already exist when this is called.
    ''' </summary>
    Protected Sub Base_GoToLocal()
        GpibDevice.GoToLocal()
    End Sub

    ''' <summary>
    ''' Writes without any check for a reply, so any response stays queued until a later read.
    ''' </summary>
    Protected Function Base_WriteToInstrumentNoWait(ByVal WriteString As String, ByRef ErrorString As String) As Boolean
        If SaveGPIBLog Then
            RecordGPIBLog(WriteString, DeviceName)
        End If
        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        Try
            GpibDevice.Write(WriteString)
        Catch ex As InvalidCastException
            ErrorString = ex.Message()
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Builds the response from as many reads as needed until a chunk ends with a line feed. For
    ''' example, the chunks "1.23" and "45" plus LF give "1.2345" plus LF. The terminator is kept in
    ''' ReadBuffer, and this method catches every exception type.
    ''' </summary>
    Protected Function Base_ReadFromInstrument(ByRef ReadBuffer As String, ByRef ErrorString As String) As Boolean
        Dim [Partial] As String

        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        ReadBuffer = ""

        Try

            Do
                [Partial] = ""
                [Partial] = GpibDevice.ReadString()
                ReadBuffer = ReadBuffer & [Partial]
            Loop Until [Partial].EndsWith(Chr(10))

        Catch ex As Exception
            ErrorString = ex.Message()
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Passes 10 as the third argument to the three-argument overload.
    ''' </summary>
    Protected Function Base_SerialPollFromInstrument(ByRef ReadByte As Byte, ByRef ErrorString As String) As Boolean
        Return Base_SerialPollFromInstrument(ReadByte, ErrorString, 10)
    End Function

    ''' <summary>
    ''' Reads exactly one byte as a one-element array and returns its only element through AByte.
    ''' </summary>
    Protected Function Base_ReadByte(ByRef AByte As Byte, ByRef ErrorString As String) As Boolean
        Dim BArray(0) As Byte

        If mbInitialized = False Then
            ErrorString = NOT_INITIALIZED
            Return False
        End If

        Try
            BArray = GpibDevice.ReadByteArray(1)

        Catch ex As InvalidCastException
            ErrorString = ex.Message()
            Return False
        End Try

        AByte = BArray(0)

        Return True

    End Function

    ''' <summary>
    ''' Appends one line of the form "timestamp: command" to
    ''' gsStartPath\gpiblog\&lt;Instrument&gt;.txt, creating the file on first use. The gpiblog
    ''' folder has to exist for the create branch to work.
    ''' </summary>
    Public Shared Function RecordGPIBLog(ByVal GpibString As String, ByVal Instrument As String) As Boolean
        Dim objWriter As IO.StreamWriter

        Try
            If IO.File.Exists(gsStartPath & "\gpiblog\" & Instrument & ".txt") Then  ' If file already exists
                objWriter = IO.File.AppendText(gsStartPath & "\gpiblog\" & Instrument & ".txt")
                objWriter.WriteLine(System.DateTime.Now.ToString & ": " & GpibString)
                objWriter.Flush()
                objWriter.Close()
            Else
                objWriter = IO.File.CreateText(gsStartPath & "\gpiblog\" & Instrument & ".txt")
                objWriter.WriteLine(System.DateTime.Now.ToString & ": " & GpibString)
                objWriter.Flush()
                objWriter.Close()
            End If
        Catch ex As InvalidCastException
            Return False
        End Try
        Return True

    End Function


#End Region


End Class
