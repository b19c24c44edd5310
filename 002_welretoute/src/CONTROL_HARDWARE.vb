''' <summary>
''' The link over which an OUT command goes. Saved by member name in the OUT command files and the
''' command tree.
''' </summary>
Public Enum CONTROL_HARDWARE
    HW_USB
    HW_RS232
    HW_TwoWire
    HW_BTCLI
    HW_ADB
    HW_CSRUSB
    HW_CSRSPI
    HW_CSRuEnergy
    HW_SSH
    HW_USEPS
    HW_Manual
    HW_SkipCommand
End Enum
