Imports System.IO.Ports

''' <summary>
''' One serial port "COM&lt;port&gt;" for the HCI, two-wire and EMMI links. Read fills InputStream.
''' </summary>
Public Class Rs232

    ''' <summary>
    ''' Same numbers as System.IO.Ports.Parity, so the CommPort file's comParity 0 is no parity.
    ''' </summary>
    Public Enum DataParity
        None = 0
        Odd = 1
        Even = 2
        Mark = 3
        Space = 4
    End Enum

    ''' <summary>
    ''' Same numbers as System.IO.Ports.StopBits, so the CommPort file's comStopBit 1 is one stop bit.
    ''' </summary>
    Public Enum DataStopBit
        One = 1
        Two = 2
        OnePointFive = 3
    End Enum

    Private m_Serial As SerialPort
    Private m_Port As Integer
    Private m_Timeout As Integer = 1000
    Private m_InputStream As Byte() = New Byte() {}

    Public Sub Open(ByVal port As Integer, ByVal baudRate As Integer, ByVal dataBits As Integer, ByVal parity As DataParity, ByVal stopBits As DataStopBit, ByVal bufferSize As Integer)
        Close()
        m_Port = port
        m_Serial = New SerialPort("COM" & port.ToString(), baudRate, CType(parity, Parity), dataBits, CType(stopBits, StopBits))
        m_Serial.ReadBufferSize = bufferSize
        m_Serial.ReadTimeout = m_Timeout
        m_Serial.Open()
    End Sub

    Public ReadOnly Property Port() As Integer
        Get
            Return m_Port
        End Get
    End Property

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return m_Serial IsNot Nothing AndAlso m_Serial.IsOpen
        End Get
    End Property

    Public WriteOnly Property Rts() As Boolean
        Set(ByVal value As Boolean)
            m_Serial.RtsEnable = value
        End Set
    End Property

    ''' <summary>
    ''' How long Read waits for each byte, in ms.
    ''' </summary>
    Public Property Timeout() As Integer
        Get
            Return m_Timeout
        End Get
        Set(ByVal value As Integer)
            m_Timeout = value
            If m_Serial IsNot Nothing Then m_Serial.ReadTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' The bytes of the last Read.
    ''' </summary>
    Public ReadOnly Property InputStream() As Byte()
        Get
            Return m_InputStream
        End Get
    End Property

    Public Sub ClearInputBuffer()
        m_Serial.DiscardInBuffer()
    End Sub

    Public Sub Write(ByVal data As Byte())
        m_Serial.Write(data, 0, data.Length)
    End Sub

    Public Sub Write(ByVal text As String)
        m_Serial.Write(text)
    End Sub

    ''' <summary>
    ''' Reads up to count bytes into InputStream (count 0: until the port stays silent for Timeout)
    ''' and returns how many were read, or -1 when none came. With waitForData False nothing is
    ''' awaited: -1 at once when no byte is buffered.
    ''' </summary>
    Public Function Read(ByVal count As Integer, ByVal waitForData As Boolean) As Integer
        Dim received As New List(Of Byte)
        If waitForData OrElse m_Serial.BytesToRead > 0 Then
            Try
                While count <= 0 OrElse received.Count < count
                    received.Add(CByte(m_Serial.ReadByte()))
                End While
            Catch ex As TimeoutException
            End Try
        End If
        m_InputStream = received.ToArray()
        If received.Count = 0 Then Return -1
        Return received.Count
    End Function

    ''' <summary>
    ''' Safe to call when the port is not open.
    ''' </summary>
    Public Sub Close()
        If m_Serial IsNot Nothing Then m_Serial.Close()
        m_Serial = Nothing
    End Sub

End Class
