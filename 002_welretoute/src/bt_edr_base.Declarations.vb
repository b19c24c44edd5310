Imports _welreto.ute.SpectrumAnalyzerBase
Imports _welreto.ute.SignalGeneratorBase


Partial Public Class bt_edr_base

    ' Reference frequency modes
    Public Shared REFERENCE_FREQUENCY_MODE_BT As String = "INT"
    ''' <summary>
    ''' Each reference mode is a Shared field rather than a constant, so a value set at run time
    ''' applies to every test in the process until it is set again.
    ''' </summary>
    Public Shared REFERENCE_FREQUENCY_MODE_SG_L As String = "INT"
    Public Shared REFERENCE_FREQUENCY_MODE_SG_H As String = "INT"
    ''' <summary>
    ''' fnSetRFAttenuation passes this value to SA.RefFrequency twice: once before its peak
    ''' search and once more after SA.Reset().
    ''' </summary>
    Public Shared REFERENCE_FREQUENCY_MODE_SA As String = "INT"

    ' Reference file for RF Path Compensation
    Public Shared RecordRefFile As Boolean = False

    ' Usb Key Codes
    Public Shared USB_KEY_BT_EDR As Short = 2
    Public Shared USB_KEY_BT_BR As Short = 4
    Public Shared USB_KEY_BT_BB As Short = 8
    Public Shared USB_KEY_BT_ULE As Short = 16
    ''' <summary>
    ''' The codes 2 to 128 are single bits, apart from 34. That value sets both the 32 bit and
    ''' the 2 bit, which is also the bit of USB_KEY_BT_EDR.
    ''' </summary>
    Public Shared USB_KEY_BT_REG As Short = 34
    Public Shared USB_KEY_BT_UWB As Short = 64
    Public Shared USB_KEY_BT_SIM As Short = 128
    Public Shared USB_KEY_LENGTH As Short = 13
    Public Shared USB_BLUETOOTH_KEY_ADDRESS As Short = 1

    ''' <summary>
    ''' Members take 0, 1 and 2 in declaration order. Inserting a member shifts the value of
    ''' every member after it.
    ''' </summary>
    Public Enum LECoded As Byte
        None
        STwo
        SEight

    End Enum


    ''' <summary>
    ''' Packet Types available
    ''' </summary>
    Public Enum PacketType As Byte

        ''' <summary>
        ''' EDR 2 Mbps DH1 packet type
        ''' </summary>
        TWO_DH1

        ''' <summary>
        ''' EDR 2 Mbps DH3 packet type
        ''' </summary>
        TWO_DH3

        ''' <summary>
        ''' EDR 2 Mbps DH5 packet type
        ''' </summary>
        TWO_DH5


        ''' <summary>
        ''' EDR 3 Mbps DH1 packet type
        ''' </summary>
        THREE_DH1

        ''' <summary>
        ''' EDR 3 Mbps DH3 packet type
        ''' </summary>
        THREE_DH3

        ''' <summary>
        ''' EDR 3 Mbps DH5 packet type
        ''' </summary>
        THREE_DH5

        ''' <summary>
        ''' BR DH1 packet type
        ''' </summary>
        DH1

        ''' <summary>
        ''' BR DH3 packet type
        ''' </summary>
        DH3

        ''' <summary>
        ''' BR DH5 packet type
        ''' </summary>
        DH5

        ''' <summary>
        ''' LE_Test is value 9, the last entry that PacketTypes has text for. LE_2Mbps, LE_LR
        ''' and NULL (10 to 12) have no text entry. They also have no payload size in
        ''' fnGetTotalPacketsByPacketType.
        ''' </summary>
        LE_Test

        LE_2Mbps

        LE_LR

        NULL

        ' Unmodulated carrier, for measuring path loss.
        UNM0
    End Enum


    ''' <summary>
    ''' Power levels selection choices
    ''' </summary>
    Public Enum PowerLevel
        ''' <summary>
        ''' maximum power
        ''' </summary>
        Max_Power = 0

        ''' <summary>
        ''' minimum power
        ''' </summary>
        Min_Power = 1

        ''' <summary>
        ''' default power level
        ''' </summary>
        Default_Power = 2

    End Enum


    ''' <summary>
    ''' Loopback transmission modes
    ''' </summary>
    Public Enum LoopbackMode As Byte

        ''' <summary>
        ''' Loopback
        ''' </summary>
        Loopback = 0

        ''' <summary>
        ''' TX mode
        ''' </summary>
        TxMode

        ''' <summary>
        ''' Direct_TX_mode
        ''' </summary>
        Direct_TX_Mode

        ''' <summary>
        ''' Direct_RX_mode
        ''' </summary>
        Direct_RX_Mode

    End Enum


    ''' <summary>
    ''' Whitening modes
    ''' </summary>
    Public Enum WhiteningMode As Byte
        ''' <summary>
        ''' These values index WhiteningModes, so 0 reads "OFF" and 1 reads "ON".
        ''' </summary>
        _Off = 0
        _On = 1
    End Enum

    ''' <summary>
    ''' Transmitter and receiver
    ''' </summary>
    Public Enum TestType As Byte
        ''' <summary>
        ''' These values index TestTypes, so the enum order and the array order must stay the
        ''' same.
        ''' </summary>
        Transmitter = 0
        Receiver
    End Enum

    ''' <summary>
    ''' Low,Middle, High
    ''' </summary>
    Public Enum TestFrequency As Byte
        ''' <summary>
        ''' These values index TestFrequencyChannels (0, 39, 78, 3, 75). FreqMessage and
        ''' TestFrequencies only have names for the first three.
        ''' </summary>
        Low = 0
        Middle
        High
        Low_Plus_Three
        High_Minus_Three
    End Enum

    Public Enum Verdict As Byte
        ''' <summary>
        ''' INCONCLUSIVE is 0, so a Verdict that was never assigned reads INCONCLUSIVE. NONE is
        ''' the value that Verdict_Combine treats as "no result".
        ''' </summary>
        INCONCLUSIVE = 0
        PASS
        FAIL
        ERR
        NOTApplicable
        NONE
    End Enum


    Public Enum NonEDRWarningOption As Byte
        NONOVERRIDE = 0
        OVERRIDE

    End Enum


    Public Enum BLE_Device_Type As Byte
        Peripheral_Central = 0
        Broadcaster_Scanner = 1
    End Enum


    ''' <summary>
    ''' Textual representation of the packet type select in the tester
    ''' </summary>
    Public Enum PKTYPESTRING As Byte
        DEV = 0
        DPSK = 1
        UNKNOWN = 2

    End Enum


    ''' <summary>
    ''' Power control toggle types represent the 
    ''' response of the out power control
    ''' </summary>
    Public Enum PowerControlResponse

        ''' <summary>
        ''' EPC_Not_Supported
        ''' </summary>
        EPC_Not_Supported

        ''' <summary>
        ''' EPC_Changed_One_Step
        ''' </summary>
        EPC_Changed_One_Step

        ''' <summary>
        ''' Max_Power
        ''' </summary>
        Max_Power

        ''' <summary>
        ''' Min_Power
        ''' </summary>
        Min_Power

        ''' <summary>
        ''' no_Maximum_Reached
        ''' </summary>
        No_Maximum_Reached

    End Enum


    ''' <summary>
    ''' associated technology of the selected test
    ''' </summary>
    Public Enum BTTechnologyType
        BR_EDR = 0
        LE = 1
    End Enum


    ''' <summary>
    ''' Constant for calibration data expiry
    ''' </summary>
    Public Const C_Calibration_Expired_Week As Double = 13

    Public Enum SuPath As Byte
        NormalToSa = 0
    End Enum

    ' Constant definitions
    Public Const C_TWOWIRECOMMAND_RESET_MASK As Integer = &H0
    ''' <summary>
    ''' Bits 15 and 14 select the command: 0x4000 receive test, 0x8000 transmit test, 0xC000
    ''' test end. Reset is 0 in that field. The frequency field is bits 13 to 8, so (word And
    ''' 0x3F00) shifted right by 8 gives 0 to 63. The packet length field is bits 7 to 2,
    ''' shifted right by 2 it also gives 0 to 63. Together the command fields cover 0xFFFC
    ''' without overlapping.
    ''' </summary>
    Public Const C_TWOWIRECOMMAND_RCVTEST_MASK As Integer = &H4000
    Public Const C_TWOWIRECOMMAND_TRMTEST_MASK As Integer = &H8000
    Public Const C_TWOWIRECOMMAND_TESTEND_MASK As Integer = &HC000
    Public Const C_TWOWIRECOMMAND_FREQUENCY_MASK As Integer = &H3F00
    Public Const C_TWOWIRECOMMAND_PACKET_LENGTH_MASK As Integer = &HFC
    ''' <summary>
    ''' The error flag is bit 0. The packet count uses the low 15 bits, 0 to 32767.
    ''' </summary>
    Public Const C_TWOWIRECOMMAND_RESULT_ERROR_MASK As Integer = &H1
    Public Const C_TWOWIRECOMMAND_PACKETCOUNT_MASK As Integer = &H7FFF

    ' Slot lengths in microseconds
    Public Const gC_Length_1_slot_us As Integer = 625
    ''' <summary>
    ''' These are multiples of the single slot: 3 × 625 = 1875 and 5 × 625 = 3125.
    ''' </summary>
    Public Const gC_Length_3_slot_us As Integer = 1875
    Public Const gC_Length_5_slot_us As Integer = 3125

    ' LE packet definitions
    Public Const gC_LE_Preamble_Bit As Integer = 8
    Public Const gC_LE_AccessCode_Bit As Integer = 48
    ''' <summary>
    ''' 296 bits = 37 bytes × 8, the same size as gC_MinPayloadLength_LE_Byte.
    ''' </summary>
    Public Const gC_LE_MaxPayload_Bit As Integer = 296
    Public Const gC_LE_CRC_Bit As Integer = 24
    Public Const gC_MinPayloadLength_LE_Byte As Integer = 37
    Public Const gC_MaxPayloadLength_LE_Byte As Integer = 255
    Public Const gC_MinPayloadLength_LE_2M_Byte As Integer = 31
    Public Const gC_MaxPayloadLength_LE_2M_Byte As Integer = 255
    Public Const gC_BeforeAfterBurst_LE_us As Integer = 50
    ''' <summary>
    ''' Held as text of 32 binary digits, in the same digit form that CalculateSyncWord produces
    ''' for its 64-digit result.
    ''' </summary>
    Public Const gC_LE_TestSyncWord As String = "10010100100000100110111010001110"

    ' Payload sizes
    Public Const PAYLOAD_OF_100K As Integer = 100000
    ''' <summary>
    ''' All of these fit in Integer (the largest is 160,000,000 &lt; 2,147,483,647). As a bit
    ''' count for fnGetTotalPacketsByPacketType, 1,600,000 with DH1 gives 7,408 packets.
    ''' </summary>
    Public Const PAYLOAD_OF_1600K As Integer = 1600000
    Public Const PAYLOAD_OF_8M As Integer = 8000000
    Public Const PAYLOAD_OF_16M As Integer = 16000000
    Public Const PAYLOAD_OF_160M As Integer = 160000000

    Public Const sTestSpecification As String = "RF.TS/2.0.E.3 Revision 2.0.E.3"

    ' General error texts
    Public Const invalidn As String = vbCrLf & "Invalid Number!"
    ''' <summary>
    ''' Every text in this group starts with vbCrLf, so it lands on its own line when appended
    ''' to other text.
    ''' </summary>
    Public Const ER_EMMI As String = vbCrLf & "Problem occurred with EMMI."
    Public Const unexperr As String = vbCrLf & "Unexpected error has occured.  Please refer to the log files for more information."
    Public Const instfail As String = vbCrLf & "Instruments failed to load.  Please ensure everything is turned on."
    Public Const sscufail As String = vbCrLf & "Could not configure the SSCU Switching Unit"
    Public Const toutfail As String = vbCrLf & "Test Mode with the OUT failed."
    Public Const instclfail As String = vbCrLf & "Instruments did not close properly. Please check cable connections, or perform hard reset."
    Public Const foutfail As String = vbCrLf & "No folder for OUT code found, please check your settings"
    Public Const wtestm As String = vbCrLf & "Wrong test mode selected please call customer support."
    Public Const badoutpf As String = vbCrLf & "The OUT parameter file was not found, please ensure that the correct OUT file was selected."
    Public Const opfreq As String = vbCrLf & "Could not set the operating frequency."
    Public Const reflvl As String = vbCrLf & "Error searching for suitable reference level, see log files for more information."
    Public Const noedrb As String = vbCrLf & "No EDR burst found."
    Public Const specrst As String = vbCrLf & "Unable to reset the spectrum analyser."
    Public Const rspfail As String = vbCrLf & "Could not find the RSP Step Attenuator in the active instrument configuration."
    Public Const pathloss As String = vbCrLf & "Failed to get the path loss for the spectrum analyser"
    Public Const podofail As String = vbCrLf & "Unable to locate the power-down ramp of the transmitter (tried 10 times)."
    Public Const invalpac As String = vbCrLf & "Invalid Packet Type"
    Public Const toutconfail As String = vbCrLf & "Could not establish test mode connection with the Object Under Test."
    Public Const cout As String = vbCrLf & "Could not read out.xml data - file might be corrupted."
    Public Const wpackett As String = vbCrLf & "Packet type used is different from the packet type selected."
    Public Const shortburst As String = vbCrLf & "Error in analyzing the spectrum analyzer trace - burst too short."
    Public Const cbterror As String = vbCrLf & "There was an error in the connection with the CBT.  Please restart the test case."
    ''' <summary>
    ''' This ends with ER_EMMI, including ER_EMMI's leading line break, so the message always
    ''' spans two lines.
    ''' </summary>
    Public Const TIM0001 As String = "Error: 0xnnnnnnnnnAD: " & ER_EMMI

End Class
