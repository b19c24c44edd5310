Imports System.Runtime.InteropServices

''' <summary>
''' Sends HCI commands to the OUT through the CSR BlueCore USB driver (csrbc) and reads back the
''' Command Complete events. cHciCommandHelper.Uninitialize(True) closes the port after every
''' command, so WriteCmd opens the device again whenever it is not open.
''' </summary>
Public Class USB

    ' DOS_DEVICE_NAME of csrbc.h (see cDevIoCtl)
    Private Const CSRBC_DEVICE_NAME As String = "\\.\csrbc01"
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const OPEN_EXISTING As Integer = 3
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    ' An HCI event is at most 2 header bytes and 255 parameter bytes.
    Private Const HCI_EVENT_BUFFER_SIZE As Integer = 257

    Private Shared ReadOnly INVALID_HANDLE_VALUE As New IntPtr(-1)

    Private m_Handle As IntPtr = INVALID_HANDLE_VALUE
    Private m_LastCommand As Byte() = Nothing
    Private m_ErrorString As String = ""

    <DllImport("kernel32", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    End Function

    <DllImport("kernel32", SetLastError:=True)>
    Private Shared Function DeviceIoControl(ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByVal lpInBuffer As Byte(), ByVal nInBufferSize As Integer, <Out()> ByVal lpOutBuffer As Byte(), ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    End Function

    <DllImport("kernel32", SetLastError:=True)>
    Private Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Sends one HCI command packet (opcode, parameter length, parameters), opening the device
    ''' first if needed. False leaves the reason in GetErrorString.
    ''' </summary>
    Public Function WriteCmd(ByVal CommandPacket As Byte()) As Boolean
        Dim BytesReturned As Integer = 0
        Try
            If m_Handle = INVALID_HANDLE_VALUE Then
                m_Handle = CreateFile(CSRBC_DEVICE_NAME, GENERIC_READ Or GENERIC_WRITE, 0, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, IntPtr.Zero)
                If m_Handle = INVALID_HANDLE_VALUE Then
                    Return SetLastError("CreateFile " & CSRBC_DEVICE_NAME)
                End If
            End If

            m_LastCommand = CommandPacket
            If Not DeviceIoControl(m_Handle, IOCTL_CSRBC_SEND_HCI_COMMAND, CommandPacket, CommandPacket.Length, Nothing, 0, BytesReturned, IntPtr.Zero) Then
                Return SetLastError("IOCTL_CSRBC_SEND_HCI_COMMAND " & HciPacket.BytesToHexString(CommandPacket))
            End If
        Catch ex As TypeLoadException
            ' DllNotFoundException or EntryPointNotFoundException: no driver library
            m_ErrorString = ex.GetType().Name & ": " & ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads events until the Command Complete event of the last command written, and returns
    ''' that event (event code first). Other events are skipped.
    ''' </summary>
    Public Function GetCmdCompleteEvent(ByRef EventPacket As Byte()) As Boolean
        Dim Buffer(HCI_EVENT_BUFFER_SIZE - 1) As Byte
        Dim BytesReturned As Integer = 0
        Dim ReceivedEvent As HciEvent = Nothing

        If m_Handle = INVALID_HANDLE_VALUE OrElse m_LastCommand Is Nothing Then
            m_ErrorString = "USB device not open: no command sent"
            Return False
        End If
        Do
            If Not DeviceIoControl(m_Handle, IOCTL_CSRBC_GET_HCI_EVENT, Nothing, 0, Buffer, Buffer.Length, BytesReturned, IntPtr.Zero) Then
                Return SetLastError("IOCTL_CSRBC_GET_HCI_EVENT")
            End If
            ' HciEvent keeps only the event's own bytes (its length octet + 2).
            ReceivedEvent = New HciEvent(Buffer)
        Loop Until ReceivedEvent.m_Event = HciEvent.HCI_EVENT.COMMAND_COMPLETE_EVENT AndAlso ReceivedEvent.VerifyCommand(m_LastCommand)

        EventPacket = ReceivedEvent.m_BytePacket
        Return True
    End Function

    Public Function GetErrorString() As String
        Return m_ErrorString
    End Function

    Public Sub Close()
        If m_Handle <> INVALID_HANDLE_VALUE Then
            CloseHandle(m_Handle)
            m_Handle = INVALID_HANDLE_VALUE
        End If
    End Sub

    Private Function SetLastError(ByVal Action As String) As Boolean
        Dim ErrorCode As Integer = Marshal.GetLastWin32Error()
        m_ErrorString = Action & ": error " & ErrorCode & ": " & New ComponentModel.Win32Exception(ErrorCode).Message
        Return False
    End Function

End Class
