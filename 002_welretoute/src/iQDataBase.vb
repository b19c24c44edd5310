''' <summary>
''' Wraps raw HCI byte packets. HciPacket supplies hex formatting, HciCommand lists command codes,
''' Reset holds a fixed reset command packet, and HciEvent parses a received event buffer. The
''' HciEvent constructor reads the parameter-length octet, trims the buffer to that length plus the
''' two header octets, caches its hex text, and maps the first octet to an HCI_EVENT. VerifyCommand
''' then searches that cached text for a command's first two octets.
''' </summary>
Public Class HciPacket

    Public Shared Function BytesToHexString(ByVal HexBytes As Byte()) As String
        ' BitConverter yields text such as "03-0C-00", and the replace turns it into "03 0C 00".
        Dim PacketStr As String = BitConverter.ToString(HexBytes)
        PacketStr = PacketStr.Replace("-", " ")
        Return PacketStr
    End Function

End Class

Public Class HciCommand
    Inherits HciPacket

    Public Enum COMMANDS
        UNKNOWN_COMMAND = &H0
        RESET_COMMAND = &H3
        LE_RECEIVER_TEST_COMMAND = &H1D
        LE_TRANSMITTER_TEST_COMMAND = &H1E
        LE_TEST_END_COMMAND = &H1F
    End Enum

End Class

Public Class Reset : Inherits HciCommand

    Public m_CmdPacket As Byte() = {&H3, &HC, &H0}

End Class


Public Class HciEvent
    Inherits HciPacket

    Public m_BytePacket As Byte()
    Public m_BytePacketStr As String
    Public m_Event As HCI_EVENT
    Public m_ParameterLength As Integer
    Public m_PacketLength As Integer

    Enum HCI_EVENT
        UNKNOWN_EVENT = &H0
        INQUIRY_COMPLETE_EVENT = &H1
        INQUIRY_RESULT_EVENT = &H2
        CONNECTION_COMPLETE_EVENT = &H3
        CONNECTION_REQUEST_EVENT = &H4
        DISCONNECTION_COMPLETE_EVENT = &H5
        COMMAND_COMPLETE_EVENT = &HE
        COMMAND_STATUS_EVENT = &HF
        HARDWARE_ERROR_EVENT = &H10
    End Enum
    
    Enum OCTET_FIELD
        EVENT_CODE
        PARAMETER_LENGTH
    End Enum
    
    Public Sub New(ByVal EventPacket As Byte())

        MyBase.New()

        'EventPacket
        m_ParameterLength = GetParameterLength(EventPacket)
        ' The two header octets are the event code and the length. For example, a buffer starting
        ' &HE, &H4 gives a packet length of 6.
        m_PacketLength = m_ParameterLength + 2
        m_BytePacket = EventPacket
        ' ReDim Preserve builds a new array of exactly that size. It drops trailing bytes, or
        ' zero-pads if the buffer was shorter.
        ReDim Preserve m_BytePacket(m_PacketLength - 1)
        m_BytePacketStr = BytesToHexString(m_BytePacket)

        'Iso Event
        m_Event = GetEvent(m_BytePacket)
    End Sub
    
    Public Shared Function GetParameterLength(ByVal EventPacket As Byte()) As Integer
        Dim ParamLen As Integer = 0
        GetByteAtIndex(EventPacket, 1, ParamLen)
        Return ParamLen
    End Function

    Public Shared Function GetEvent(ByVal EventPacket As Byte()) As HCI_EVENT
        Dim EventOctet As Integer = GetEventOctet(EventPacket)
        ' An octet of zero or a missing octet stays UNKNOWN_EVENT. Codes absent from the enum
        ' still pass through CType as raw values.
        If EventOctet > 0 Then
            For Each HciEvent As HCI_EVENT In [Enum].GetValues(GetType(HCI_EVENT))
                If HciEvent = EventOctet Then
                    EventOctet = HciEvent
                    Exit For
                End If
            Next
        End If
        Return CType(EventOctet, HCI_EVENT)
    End Function

    Public Shared Function GetEventOctet(ByVal EventPacket As Byte()) As Integer
        Dim EventOctet As Integer = 0
        GetByteAtIndex(EventPacket, 0, EventOctet)
        Return EventOctet
    End Function
    
    Public Function VerifyCommand(ByVal CommandPacket As Byte()) As Boolean
        Dim CommandOctetPacket As Byte()
        Dim OctetLength As Integer = 1
        Dim CommandOctets As String
        Dim Result As Boolean = False

        ' An upper bound of 1 gives two elements, matching the two octets copied. For Reset these
        ' are &H03 &H0C, which become "03 0C".
        ReDim CommandOctetPacket(OctetLength)

        Array.Copy(CommandPacket, CommandOctetPacket, 2)

        CommandOctets = BytesToHexString(CommandOctetPacket)
        ' The match is a substring search anywhere in the event's hex text.
        If Me.m_BytePacketStr.IndexOf(CommandOctets) >= 0 Then
            Result = True
        End If
        Return Result
    End Function

    
    ''' <summary>
    ''' Out-of-range indexes return False and leave Value unchanged, so the callers' zero default
    ''' stands.
    ''' </summary>
    Public Shared Function GetByteAtIndex(ByVal EventPacket As Byte(), ByVal Index As Integer, ByRef Value As Integer) As Boolean
        Dim Result As Boolean = False
        If EventPacket.Length > Index Then
            Value = Convert.ToInt32(EventPacket(Index))
            Result = True
        End If
        Return Result
    End Function
    
End Class
