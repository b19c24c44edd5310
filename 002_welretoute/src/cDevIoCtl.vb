''' <summary>
''' Builds the numeric Windows I/O control codes for two USB Bluetooth driver interfaces, named here
''' BTWUSB and CSRBC. Each code packs four parts: device type, function number, buffer transfer
''' method and required access. The integer constants supply those parts, and CTL_CODE scales and
''' ORs them into one Integer. The IOCTL_ fields are ordinary variables rather than Const because
''' their initializers call CTL_CODE, so they are computed when the module is first touched. Every
''' code here uses FILE_DEVICE_UNKNOWN and FILE_ANY_ACCESS, so the codes differ only in function
''' number and method.
''' </summary>
Public Module cDevIoCtl

    'Device IOCtl from Cambridge Silicon Radio
    'check Wdk build 7600.16385 sourcen -> d:\7600.16385.1\src\usb\btwusb\btwusb.h 
    Public Const FILE_DEVICE_BEEP As Integer = 1
    ''' <summary>
    ''' The device type values run consecutively from 1 and form the high field of a control code,
    ''' multiplied by 65536 in CTL_CODE. They must keep the numbering the Windows headers use,
    ''' because a driver compares the whole packed code and a shifted type would give codes it does
    ''' not recognize.
    ''' </summary>
    Public Const FILE_DEVICE_CD_ROM As Integer = 2
    Public Const FILE_DEVICE_CD_ROM_FILE_SYSTEM As Integer = 3
    Public Const FILE_DEVICE_CONTROLLER As Integer = 4
    Public Const FILE_DEVICE_DATALINK As Integer = 5
    Public Const FILE_DEVICE_DFS As Integer = 6
    Public Const FILE_DEVICE_DISK As Integer = 7
    Public Const FILE_DEVICE_DISK_FILE_SYSTEM As Integer = 8
    Public Const FILE_DEVICE_FILE_SYSTEM As Integer = 9
    Public Const FILE_DEVICE_INPORT_PORT As Integer = 10
    Public Const FILE_DEVICE_KEYBOARD As Integer = 11
    Public Const FILE_DEVICE_MAILSLOT As Integer = 12
    Public Const FILE_DEVICE_MIDI_IN As Integer = 13
    Public Const FILE_DEVICE_MIDI_OUT As Integer = 14
    Public Const FILE_DEVICE_MOUSE As Integer = 15
    Public Const FILE_DEVICE_MULTI_UNC_PROVIDER As Integer = 16
    Public Const FILE_DEVICE_NAMED_PIPE As Integer = 17
    Public Const FILE_DEVICE_NETWORK As Integer = 18
    Public Const FILE_DEVICE_NETWORK_BROWSER As Integer = 19
    Public Const FILE_DEVICE_NETWORK_FILE_SYSTEM As Integer = 20
    Public Const FILE_DEVICE_NULL As Integer = 21
    Public Const FILE_DEVICE_PARALLEL_PORT As Integer = 22
    Public Const FILE_DEVICE_PHYSICAL_NETCARD As Integer = 23
    Public Const FILE_DEVICE_PRINTER As Integer = 24
    Public Const FILE_DEVICE_SCANNER As Integer = 25
    Public Const FILE_DEVICE_SERIAL_MOUSE_PORT As Integer = 26
    Public Const FILE_DEVICE_SERIAL_PORT As Integer = 27
    Public Const FILE_DEVICE_SCREEN As Integer = 28
    Public Const FILE_DEVICE_SOUND As Integer = 29
    Public Const FILE_DEVICE_STREAMS As Integer = 30
    Public Const FILE_DEVICE_TAPE As Integer = 31
    Public Const FILE_DEVICE_TAPE_FILE_SYSTEM As Integer = 32
    Public Const FILE_DEVICE_TRANSPORT As Integer = 33
    ''' <summary>
    ''' This is the only device type any code in this module uses, so every IOCTL_ field carries 34
    ''' in bits 16 and up. 34 times 65536 is 2228224, hexadecimal 220000, which is the common high
    ''' part of all of them.
    ''' </summary>
    Public Const FILE_DEVICE_UNKNOWN As Integer = 34
    Public Const FILE_DEVICE_VIDEO As Integer = 35
    Public Const FILE_DEVICE_VIRTUAL_DISK As Integer = 36
    Public Const FILE_DEVICE_WAVE_IN As Integer = 37
    Public Const FILE_DEVICE_WAVE_OUT As Integer = 38
    Public Const FILE_DEVICE_8042_PORT As Integer = 39
    Public Const FILE_DEVICE_NETWORK_REDIRECTOR As Integer = 40
    Public Const FILE_DEVICE_BATTERY As Integer = 41
    Public Const FILE_DEVICE_BUS_EXTENDER As Integer = 42
    Public Const FILE_DEVICE_MODEM As Integer = 43
    Public Const FILE_DEVICE_VDM As Integer = 44
    Public Const FILE_DEVICE_MASS_STORAGE As Integer = 45
    Public Const FILE_DEVICE_SMB As Integer = 46
    Public Const FILE_DEVICE_KS As Integer = 47
    Public Const FILE_DEVICE_CHANGER As Integer = 48
    Public Const FILE_DEVICE_SMARTCARD As Integer = 49
    Public Const FILE_DEVICE_ACPI As Integer = 50
    Public Const FILE_DEVICE_DVD As Integer = 51
    Public Const FILE_DEVICE_FULLSCREEN_VIDEO As Integer = 52
    Public Const FILE_DEVICE_DFS_FILE_SYSTEM As Integer = 53
    Public Const FILE_DEVICE_DFS_VOLUME As Integer = 54
    Public Const FILE_DEVICE_SERENUM As Integer = 55
    Public Const FILE_DEVICE_TERMSRV As Integer = 56
    Public Const FILE_DEVICE_KSEC As Integer = 57
    Public Const FILE_DEVICE_FIPS As Integer = 58

    ''' <summary>
    ''' Method occupies the two lowest bits of a control code and is OR-ed in without scaling, so
    ''' only 0 to 3 are valid, and a larger value would spill into the function field. It also tells
    ''' the I/O manager how to pass the caller's buffers: buffered copies them through a system
    ''' buffer, while the direct methods map the caller's buffer for the driver.
    ''' </summary>
    Public Const METHOD_BUFFERED As Integer = 0
    Public Const METHOD_IN_DIRECT As Integer = 1
    ''' <summary>
    ''' METHOD_OUT_DIRECT is used only by the two LEGACY codes and by the SCO receive code ending in
    ''' MD. Every other code in the module is METHOD_BUFFERED.
    ''' </summary>
    Public Const METHOD_OUT_DIRECT As Integer = 2
    Public Const METHOD_NEITHER As Integer = 3

    ''' <summary>
    ''' Access is multiplied by 16384, which places it in bits 14 and 15. Every code here passes
    ''' FILE_ANY_ACCESS, so those bits stay zero and the I/O manager does not check the handle's
    ''' granted read or write rights for these requests.
    ''' </summary>
    Public Const FILE_ANY_ACCESS As Integer = 0
    Public Const FILE_READ_ACCESS As Integer = 1
    ''' <summary>
    ''' Read and write access would set bit 14 and bit 15 respectively, that is 16384 and 32768
    ''' after scaling. Passing both as 3 would set the two bits together, since CTL_CODE does plain
    ''' arithmetic on whatever it is given.
    ''' </summary>
    Public Const FILE_WRITE_ACCESS As Integer = 2

    Public Const IOCTL_NOT_SUPPORTED As Integer = 65535

    ' CSR IOCTL Code definitions
    Public Const BTWUSB_IOCTL_INDEX As Integer = 2202
    ''' <summary>
    ''' Base added to every CSRBC function offset below, so changing it shifts all CSRBC codes
    ''' together; with 0 the function number equals the offset. By contrast, BTWUSB_IOCTL_INDEX
    ''' feeds only the pipe-info code, while the other BTWUSB codes pass 2203 to 2240 as literals
    ''' and would not follow a change to it. Worked example for that base: CTL_CODE(34, 2202, 0, 0)
    ''' is 2228224 Or 8808, giving 2237032, hexadecimal 222268.
    ''' </summary>
    Public Const CSRBC_IOCTL_INDEX As Integer = 0

    ' define some CSR IOCTL Code from btwusb.h
    ' #define FSCTL_BTWUSB_BASE FILE_DEVICE_BLUETOOTH
    ' #define FSCTL_BTWUSB_BASE FILE_DEVICE_UNKNOWN
    ' #define _BTWUSB_CTL_CODE(_Function) CTL_CODE(FSCTL_BTWUSB_BASE, _Function, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_PIPE_INFO       _BTWUSB_CTL_CODE(2202)
    Public IOCTL_BTWUSB_GET_PIPE_INFO As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, BTWUSB_IOCTL_INDEX, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_DEVICE_DESCRIPTOR   _BTWUSB_CTL_CODE(2203)
    Public IOCTL_BTWUSB_GET_DEVICE_DESCRIPTOR As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2203, METHOD_BUFFERED, FILE_ANY_ACCESS)
    '  #define FSCTL_BTWUSB_GET_CONFIGURATION_DESCRIPTOR   _BTWUSB_CTL_CODE(2204)
    Public IOCTL_BTWUSB_GET_CONFIGURATION_DESCRIPTOR As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2204, METHOD_BUFFERED, FILE_ANY_ACCESS)
    '   #define FSCTL_BTWUSB_PUT       _BTWUSB_CTL_CODE(2205)
    Public IOCTL_BTWUSB_PUT As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2205, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_PUT_CMD     _BTWUSB_CTL_CODE(2206)
    Public IOCTL_BTWUSB_PUT_CMD As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2206, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET       _BTWUSB_CTL_CODE(2207)
    Public IOCTL_BTWUSB_GET As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2207, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_EVENT     _BTWUSB_CTL_CODE(2208)
    Public IOCTL_BTWUSB_GET_EVENT As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2208, METHOD_BUFFERED, FILE_ANY_ACCESS)
    '  #define FSCTL_BTWUSB_GET_STATS     _BTWUSB_CTL_CODE(2209)
    Public IOCTL_BTWUSB_GET_STATS As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2209, METHOD_BUFFERED, FILE_ANY_ACCESS)
    '   #define FSCTL_BTWUSB_CLEAR_STATS   _BTWUSB_CTL_CODE(2210)
    Public IOCTL_BTWUSB_CLEAR_STATS As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2210, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_VERSION   _BTWUSB_CTL_CODE(2211)
    Public IOCTL_BTWUSB_GET_VERSION As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2211, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_CANCEL_READ       _BTWUSB_CTL_CODE(2212)
    Public IOCTL_BTWUSB_CANCEL_READ As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2212, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_SUBMIT_READ       _BTWUSB_CTL_CODE(2213)
    Public IOCTL_BTWUSB_SUBMIT_READ As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2213, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_RESET_PORT    _BTWUSB_CTL_CODE(2214)
    Public IOCTL_BTWUSB_RESET_PORT As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2214, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_IDS       _BTWUSB_CTL_CODE(2215)
    Public IOCTL_BTWUSB_GET_IDS As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2215, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GO_DFU       _BTWUSB_CTL_CODE(2216)
    Public IOCTL_BTWUSB_GO_DFU As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2216, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_UNCOND_SUSPEND     _BTWUSB_CTL_CODE(2217)
    Public IOCTL_BTWUSB_UNCOND_SUSPEND As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2217, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_COND_SUSPEND       _BTWUSB_CTL_CODE(2218)
    Public IOCTL_BTWUSB_COND_SUSPEND As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2218, METHOD_BUFFERED, FILE_ANY_ACCESS)
    '   #define FSCTL_BTWUSB_GET_HARDWARE_ID       _BTWUSB_CTL_CODE(2219)
    Public IOCTL_BTWUSB_GET_HARDWARE_ID As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2219, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_DEVICE_DESC     _BTWUSB_CTL_CODE(2220)
    Public IOCTL_BTWUSB_GET_DEVICE_DESC As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2220, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_SET_VOICE       _BTWUSB_CTL_CODE(2221)
    Public IOCTL_BTWUSB_SET_VOICE As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2221, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_PUT_VOICE       _BTWUSB_CTL_CODE(2222)
    Public IOCTL_BTWUSB_PUT_VOICE As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2222, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_VOICE       _BTWUSB_CTL_CODE(2223)
    Public IOCTL_BTWUSB_GET_VOICE As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2223, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_SET_EXCLUSIVE_ACCESS     _BTWUSB_CTL_CODE(2224)
    Public IOCTL_BTWUSB_SET_EXCLUSIVE_ACCESS As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2224, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_RESET_EXCLUSIVE_ACCESS     _BTWUSB_CTL_CODE(2225)
    Public IOCTL_BTWUSB_RESET_EXCLUSIVE_ACCESS As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2225, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_SET_VOICE_16BIT     _BTWUSB_CTL_CODE(2226)
    Public IOCTL_BTWUSB_SET_VOICE_16BIT As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2226, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_SET_VOICE_8BIT       _BTWUSB_CTL_CODE(2227)
    Public IOCTL_BTWUSB_SET_VOICE_8BIT As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2227, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_ADD_VOICE_CHANNEL    _BTWUSB_CTL_CODE(2228)
    Public IOCTL_BTWUSB_ADD_VOICE_CHANNEL As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2228, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_REMOVE_VOICE_CHANNEL    _BTWUSB_CTL_CODE(2229)
    Public IOCTL_BTWUSB_REMOVE_VOICE_CHANNEL As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2229, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_ENTER_SEL_SUSPEND   _BTWUSB_CTL_CODE(2230)
    Public IOCTL_BTWUSB_ENTER_SEL_SUSPEND As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2230, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_CANCEL_SEL_SUSPEND   _BTWUSB_CTL_CODE(2231)
    Public IOCTL_BTWUSB_CANCEL_SEL_SUSPEND As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2231, METHOD_BUFFERED, FILE_ANY_ACCESS)
    '   #define FSCTL_BTWUSB_GET_STATUS       _BTWUSB_CTL_CODE(2232)
    Public IOCTL_BTWUSB_GET_STATUS As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2232, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_SET_REMOTE_WAKEUP_IN_SUSPEND     _BTWUSB_CTL_CODE(2233)
    Public IOCTL_BTWUSB_SET_REMOTE_WAKEUP_IN_SUSPEND As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2233, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_IS_BRCM_DIAG_AVAILABLE   _BTWUSB_CTL_CODE(2234)
    Public IOCTL_BTWUSB_IS_BRCM_DIAG_AVAILABLE As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2234, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_PUT_DIAG   _BTWUSB_CTL_CODE(2235)
    Public IOCTL_BTWUSB_PUT_DIAG As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2235, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_DIAG   _BTWUSB_CTL_CODE(2236)
    Public IOCTL_BTWUSB_GET_DIAG As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2236, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_SET_PRIORITY   _BTWUSB_CTL_CODE(2237)
    Public IOCTL_BTWUSB_SET_PRIORITY As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2237, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_PRIORITY   _BTWUSB_CTL_CODE(2238)
    Public IOCTL_BTWUSB_GET_PRIORITY As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2238, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_SERIAL_NUMBER   _BTWUSB_CTL_CODE(2239)
    Public IOCTL_BTWUSB_GET_SERIAL_NUMBER As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2239, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' #define FSCTL_BTWUSB_GET_PDO_NAME   _BTWUSB_CTL_CODE(2240)
    Public IOCTL_BTWUSB_GET_PDO_NAME As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, 2240, METHOD_BUFFERED, FILE_ANY_ACCESS)

    ' define some CSR IOCTL Code from csrbc.h
    '     #define CSRBC_CTL_CODE(_Function) CTL_CODE(FSCTL_CSRBC_BASE, _Function, METHOD_BUFFERED, FILE_ANY_ACCESS)
    '   #define NT_DEVICE_NAME L"\\device\\csrbc01"
    '   #define DOS_DEVICE_NAME L"\\\\.\\csrbc01"
    '   #define DOS_DEVICE_NAME L"\\\\.\\csrbc01"
    ' ----------- extended CSR IOCTL (09.2013) ------- START -----------
    ' IOCTL_CSRBC_SEND_HCI_COMMAND_LEGACY (with issue IRQL)
    Public IOCTL_CSRBC_SEND_HCI_COMMAND As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 0, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ''' <summary>
    ''' Shares function 0 with IOCTL_CSRBC_SEND_HCI_COMMAND and differs only in method. The two
    ''' codes are 2228226 and 2228224 (hexadecimal 220002 and 220000), so they differ only in their
    ''' low two bits, and a caller must choose the one whose buffer handling matches the request.
    ''' </summary>
    Public IOCTL_CSRBC_SEND_HCI_COMMAND_LEGACY As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 0, METHOD_OUT_DIRECT, FILE_ANY_ACCESS) ' LEGACY
    ''' <summary>
    ''' Each step of the offset adds 4 to the code because the function number is multiplied by 4.
    ''' Offset 1 therefore gives 2228228, hexadecimal 220004.
    ''' </summary>
    Public IOCTL_CSRBC_GET_HCI_EVENT As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 1, METHOD_BUFFERED, FILE_ANY_ACCESS)
    Public IOCTL_CSRBC_GET_VERSION As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 2, METHOD_BUFFERED, FILE_ANY_ACCESS)
    Public IOCTL_CSRBC_GET_DRIVER_NAME As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 3, METHOD_BUFFERED, FILE_ANY_ACCESS)
    Public IOCTL_CSRBC_GET_CONFIG_DESCRIPTOR As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 4, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ''' <summary>
    ''' The CSRBC descriptor codes at offsets 4 and 5 are different numbers from the BTWUSB
    ''' descriptor codes built from 2203 and 2204, even though the names are alike. A request sent
    ''' to one driver interface must therefore use that interface's field.
    ''' </summary>
    Public IOCTL_CSRBC_GET_DEVICE_DESCRIPTOR As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 5, METHOD_BUFFERED, FILE_ANY_ACCESS)
    Public IOCTL_CSRBC_RESET_DEVICE As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 6, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' IOCTL_CSRBC_SEND_HCI_DATA_LEGACY (with issue IRQL)
    Public IOCTL_CSRBC_SEND_HCI_DATA_LEGACY As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 10, METHOD_OUT_DIRECT, FILE_ANY_ACCESS) ' LEGACY
    ''' <summary>
    ''' Offset 10 pairs with the LEGACY data code just above in the same way the command codes pair
    ''' at offset 0. 10 times 4 is 40, so this buffered code is 2228264 (hexadecimal 220028) and the
    ''' OUT_DIRECT one is 2228266.
    ''' </summary>
    Public IOCTL_CSRBC_SEND_HCI_DATA As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 10, METHOD_BUFFERED, FILE_ANY_ACCESS)
    Public IOCTL_CSRBC_GET_HCI_DATA As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 11, METHOD_BUFFERED, FILE_ANY_ACCESS)
    Public IOCTL_CSRBC_BLOCK_HCI_EVENT As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 12, METHOD_BUFFERED, FILE_ANY_ACCESS)
    Public IOCTL_CSRBC_BLOCK_HCI_DATA As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 13, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ''' <summary>
    ''' Offset 14 adds 56, giving 2228280, hexadecimal 220038.
    ''' </summary>
    Public IOCTL_CSRBC_SEND_CONTROL_TRANSFER As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 14, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ' SCO (data)
    Public IOCTL_CSRBC_START_SCO_DATA As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 16, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ''' <summary>
    ''' Send and receive sit between the start code at offset 16 and the stop code at offset 19. The
    ''' four codes are 4 apart each, running from 2228288 (hexadecimal 220040) to 2228300.
    ''' </summary>
    Public IOCTL_CSRBC_SEND_SCO_DATA As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 17, METHOD_BUFFERED, FILE_ANY_ACCESS)
    Public IOCTL_CSRBC_RECV_SCO_DATA As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 18, METHOD_BUFFERED, FILE_ANY_ACCESS)
    Public IOCTL_CSRBC_STOP_SCO_DATA As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 19, METHOD_BUFFERED, FILE_ANY_ACCESS)
    ''' <summary>
    ''' Offset 20 adds 80, giving 2228304, hexadecimal 220050. The HID switch code and the MD
    ''' receive code continue at offsets 21 and 22.
    ''' </summary>
    Public IOCTL_CSRBC_SET_EVENT_LENGTH As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 20, METHOD_BUFFERED, FILE_ANY_ACCESS)

    ' Use HID-Switch command (local cmd genrates HID-CR command out of csrbc to switch int device mode
    Public IOCTL_CSRBC_HCI_HID_SWITCH_COMMAND As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 21, METHOD_BUFFERED, FILE_ANY_ACCESS)

    ' SCO (data) to MDaemon
    Public IOCTL_CSRBC_RECV_SCO_DATA_MD As Integer = CTL_CODE(FILE_DEVICE_UNKNOWN, CSRBC_IOCTL_INDEX + 22, METHOD_OUT_DIRECT, FILE_ANY_ACCESS)


    'define some Macros from ationdef.h
    '    #define CTL_CODE( DeviceType, Function, Method, Access ) (                 \
    '    ((DeviceType) << 16) | ((Access) << 14) | ((Function) << 2) | (Method) \
    ')
    '  -----------------------------
    '    Result := Int(DeviceType) Shl 16 Or Int(Access) Shl 14 _
    '          Or Int(FunctionCode) Shl 2 Or Int(Method)
    '  -----------------------------
    '   in C you can also write:   Result := Bitwice;
    '  Bitwice := DeviceType << 16 | Access << 14 | FunctionCode << 2| Method;
    ' Bit field definitions
    ' Access:
    '          0       RW      Valid values
    '      00 FILE_ANY_ACCESS
    '      01 FILE_READ_ACCESS    0x01
    '      10 FILE_WRITE_ACCESS   0x02
    '      11 FILE_ACCESS_MASK    0x03
    ' Function:
    '     15      Vendor (1 = vendor, 0 = Microsoft)
    '     13- 0   Function code (0x800.. = vendor)
    ' Method:
    '      0       METHOD_BUFFERED
    '      1       METHOD_IN_DIRECT
    '      2       METHOD_OUT_DIRECT
    '      3       METHOD_NEITHER
    Public Function CTL_CODE(ByVal DeviceType As Integer, ByVal DeviceFunction As Integer, ByVal Method As Integer, ByVal Access As Integer) As Integer
        ' VB's * binds tighter than Or, so type, access and function are each scaled into place
        ' before they are combined, and Method is OR-ed in last at bit 0. For nonnegative values,
        ' multiplying by 65536, 16384 and 4 equals shifting left by 16, 14 and 2, and Or equals
        ' addition while the fields do not overlap. Function numbers must stay below 4096 to keep
        ' clear of the access bits, and a device type of 32768 or more would overflow the 32-bit
        ' Integer. Example: CTL_CODE(34, 2213, 0, 0) is 2228224 Or 8852, which is 2237076.
        CTL_CODE = (DeviceType * 65536 Or Access * 16384 Or DeviceFunction * 4) Or Method  'easy C likes
    End Function

End Module
