''' <summary>
''' Enumerations shared by the instrument drivers: connectors, IO and RF port flag sets, instrument
''' kinds and short codes, modes, reference sources, self-test results and wireless technologies.
''' Most are stored as Byte, so their values fit 0 to 255.
''' </summary>
Public Enum InputConnector As Byte
    RF1 = 0
    RF2 = 1
    ''' <summary>
    ''' Values are positions, not port numbers. RF4 is 2, so casting the number 4 to InputConnector
    ''' gives no named member.
    ''' </summary>
    RF4 = 2
End Enum

''' <summary>
''' Each member is its own bit, so values combine. For example, GPIB Or USB = 5, and HasFlag(TCPIP)
''' on that value is False.
''' </summary>
<Flags()> _
Public Enum InstrumentIOConfigurationTypes
    None = 0
    GPIB = 1
    TCPIP = 2
    USB = 4
End Enum

<Flags()> _
Public Enum InstrumentRFPortConfigurationTypes
    ''' <summary>
    ''' None is 1 rather than 0, so it behaves as an ordinary bit. For example, None Or RF1COM = 3,
    ''' and a value of 0 matches no member.
    ''' </summary>
    None = 1
    RF1COM = 2
    RF1OUT = 4
    RF2COM = 8
    RF3COM = 16
    RF3OUT = 32
    RF4COM = 64
End Enum

Public Enum InstrumentShortType
    [OUT] = 0
    SU = 1
    BT = 2
    SA = 3
    PM = 4
    SG_L = 5
    SG_H = 6
    PS = 7
End Enum

Public Enum InstrumentType As Byte
    itSPECTRUM_ANALYZER = 0
    itSIGNAL_GENERATOR = 1
    itPOWER_METER = 2
    itPOSITIONER = 3
    itBASE_STATION_SIMULATOR = 4
    itBLUETOOTH_SIGNALING_UNIT = 5
    itSWITCH_UNIT = 6
    itSTEP_ATTENUATOR = 7
    itSIGNAL_ANALYZER = 8
    itBLUETOOTH_TESTER = 9
    itBLUETOOTH_OUT = 10
    itREFERENCE_ANTENNA = 11
    itPOWER_SUPPLY = 12
    itINSTRUMENT_BASE = 13
End Enum

Public Enum OpMode As Byte
    omLOCAL = 0
    omREMOTE = 1
End Enum

Public Enum OutputConnector As Byte
    RF1 = 0
    RF2 = 1
    RF3 = 2
End Enum

Public Enum PacketDataState As Byte
    pdOFF = 0
    pdIDLE = 1
    pdATTACH_IN_PROGRESS = 2
    pdATTACHED = 3
    pdDETACH_IN_PROGRESS = 4
    pdCONFIGURING_TBF = 5
    pdACTIVE_TEST_MODE = 6
    pdROUTING_AREA_UPDATE_IN_PROGRESS = 7
    pdDUAL_BAND_TBF_ESTABLISHED = 8
    pdFALLBACK_PENDING = 9
    pdTBF_PENDING = 10
    pdUNKNOWN = 11
End Enum

Public Enum RefFreqMode As Byte
    EXT = 0
    INT = 1
    BT = 2
    SA = 3
    ''' <summary>
    ''' SG_L is 4 here but 5 in InstrumentShortType, so converting between the two enums by number
    ''' lands on a different name.
    ''' </summary>
    SG_L = 4
    SG_H = 5
End Enum

Public Enum ReferenceOscillatorSource As Byte
    rsINTERNAL = 0
    rsEXTERNAL = 1
End Enum

Public Enum SelfTestResult As Byte
    strPASSED = 0
    strFAILED = 1
    strNOTAVAILABLE = 2
End Enum

Public Enum WirelessTechnology As Byte
    GSM = 0
    GPRS = 1
    EGPRS = 2
    TDMA = 3
    CDMA = 4
    AMPS = 5
    WCDMA = 6
    BLUETOOTH = 7
    UNKNOWN = 8
End Enum
