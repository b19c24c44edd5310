' Text constants and lookup arrays shared by the test methods: test-case identifiers and their
' descriptions, error, warning and progress messages, unit suffixes and display lists for the
' option enums. Nothing here runs; the rules lie in how the strings are meant to be joined. Names
' and descriptions pair by the number in the constant name. Messages that begin with ': ' or a
' space expect text in front, and those that end with ': ' expect a value after. The arrays at the
' end follow the order of the enums in the declarations file for the entries they have.
Partial Public Class bt_edr_base


#Region "Payload Length Definitions for Payload Patterns"
    ' Payload length definition for payload patterns
    Public Shared Payloads As String() = {"PRBS9", "All 0", "All 1", "10101010", "11110000"} ' Definition of available packet patterns: PRBS9=Pseudo Random Bit Sequence 9 polynom; All 0=Payload is filled up with "0000"; All 1=Payload is filled up with "1111";10101010=Payload is filled up with "10101010"; 11110000=Payload is filled up with "11110000"(Default PRBS9);

#End Region

#Region "Score card sheet name constants"

    ''' <summary>
    ''' The system check has a name and a description but no number. TM_DESCRIPTION_EDR_System_Check
    ''' pairs with TM_NAME_SYS_Check even though the two names share no suffix.
    ''' </summary>
    Public Const TM_NAME_SYS_Check As String = "System Check"
    Public Const TM_DESCRIPTION_EDR_System_Check As String = "Bluetooth RF Test Solution System Check"
#Region "EDR Test name definations"

#Region "EDR Transmitter tests"

    ' EDR Transmitter tests (EDR 3M)
    Public Const TM_NAME_TRM_01 As String = "TP/TRM/CA/BV-01-C"
    ''' <summary>
    ''' Transmitter identifiers follow the pattern TP/TRM/CA/BV-nn-C, where nn is the number in the
    ''' constant name, and TM_DESCRIPTION_TRM_nn further down gives the display text. Numbers 11 and
    ''' 12 carry an extra _SETB in the name constant but not in the identifier text or in the
    ''' description constant, so the pairing for those two has to be written out by hand.
    ''' </summary>
    Public Const TM_NAME_TRM_02 As String = "TP/TRM/CA/BV-02-C"
    Public Const TM_NAME_TRM_03 As String = "TP/TRM/CA/BV-03-C"
    Public Const TM_NAME_TRM_04 As String = "TP/TRM/CA/BV-04-C"
    Public Const TM_NAME_TRM_05 As String = "TP/TRM/CA/BV-05-C"
    Public Const TM_NAME_TRM_06 As String = "TP/TRM/CA/BV-06-C"
    Public Const TM_NAME_TRM_07 As String = "TP/TRM/CA/BV-07-C"
    Public Const TM_NAME_TRM_08 As String = "TP/TRM/CA/BV-08-C"
    Public Const TM_NAME_TRM_09 As String = "TP/TRM/CA/BV-09-C"
    Public Const TM_NAME_TRM_10 As String = "TP/TRM/CA/BV-10-C"
    Public Const TM_NAME_TRM_11_SETB As String = "TP/TRM/CA/BV-11-C"
    Public Const TM_NAME_TRM_12_SETB As String = "TP/TRM/CA/BV-12-C"
    Public Const TM_NAME_TRM_13 As String = "TP/TRM/CA/BV-13-C"
    Public Const TM_NAME_TRM_14 As String = "TP/TRM/CA/BV-14-C"

    ' TAC Test cases (EDR 3M)
    Public Const TM_NAME_TRM_01_TAC As String = "TAC/TRM/CA/BV-01-C"
    ''' <summary>
    ''' Each TAC identifier is the TP identifier with 'TAC/' in place of 'TP/' and the same number.
    ''' No separate TAC descriptions are declared; TM_DESCRIPTION_PREFIX_TAC, which ends in ': ', is
    ''' the text provided for putting in front of a regular description.
    ''' </summary>
    Public Const TM_NAME_TRM_02_TAC As String = "TAC/TRM/CA/BV-02-C"
    Public Const TM_NAME_TRM_03_TAC As String = "TAC/TRM/CA/BV-03-C"
    Public Const TM_NAME_TRM_04_TAC As String = "TAC/TRM/CA/BV-04-C"
    Public Const TM_NAME_TRM_05_TAC As String = "TAC/TRM/CA/BV-05-C"
    Public Const TM_NAME_TRM_06_TAC As String = "TAC/TRM/CA/BV-06-C"
    Public Const TM_NAME_TRM_07_TAC As String = "TAC/TRM/CA/BV-07-C"
    Public Const TM_NAME_TRM_08_TAC As String = "TAC/TRM/CA/BV-08-C"
    Public Const TM_NAME_TRM_09_TAC As String = "TAC/TRM/CA/BV-09-C"
    Public Const TM_NAME_TRM_10_TAC As String = "TAC/TRM/CA/BV-10-C"
    Public Const TM_NAME_TRM_11_SETB_TAC As String = "TAC/TRM/CA/BV-11-C"
    Public Const TM_NAME_TRM_12_SETB_TAC As String = "TAC/TRM/CA/BV-12-C"
    Public Const TM_NAME_TRM_13_TAC As String = "TAC/TRM/CA/BV-13-C"
    Public Const TM_NAME_TRM_14_TAC As String = "TAC/TRM/CA/BV-14-C"

#End Region

#Region "BT Low Energy Transmitter Test Names "

    ' Bluetooth low energy Transmitter tests
    Public Const TM_NAME_LE_TRM_01 As String = "TP/TRM-LE/CA/BV-01-C"
    ''' <summary>
    ''' LE transmitter identifiers use TRM-LE in the path and pair by number with
    ''' TM_DESCRIPTION_LE_TRM_nn. Numbers 01 to 07 have no suffix.
    ''' </summary>
    Public Const TM_NAME_LE_TRM_02 As String = "TP/TRM-LE/CA/BV-02-C"
    Public Const TM_NAME_LE_TRM_03 As String = "TP/TRM-LE/CA/BV-03-C"
    Public Const TM_NAME_LE_TRM_04 As String = "TP/TRM-LE/CA/BV-04-C"
    Public Const TM_NAME_LE_TRM_05 As String = "TP/TRM-LE/CA/BV-05-C"
    Public Const TM_NAME_LE_TRM_06 As String = "TP/TRM-LE/CA/BV-06-C"
    Public Const TM_NAME_LE_TRM_07 As String = "TP/TRM-LE/CA/BV-07-C"

    ' TAC Bluetooth low energy Transmitter Tests
    Public Const TM_NAME_LE_TRM_01_TAC As String = "TAC/TRM-LE/CA/BV-01-C"
    ''' <summary>
    ''' The LE TAC identifiers mirror 01 to 07 only; the numbers 08 to 14 below have no TAC form.
    ''' </summary>
    Public Const TM_NAME_LE_TRM_02_TAC As String = "TAC/TRM-LE/CA/BV-02-C"
    Public Const TM_NAME_LE_TRM_03_TAC As String = "TAC/TRM-LE/CA/BV-03-C"
    Public Const TM_NAME_LE_TRM_04_TAC As String = "TAC/TRM-LE/CA/BV-04-C"
    Public Const TM_NAME_LE_TRM_05_TAC As String = "TAC/TRM-LE/CA/BV-05-C"
    Public Const TM_NAME_LE_TRM_06_TAC As String = "TAC/TRM-LE/CA/BV-06-C"
    Public Const TM_NAME_LE_TRM_07_TAC As String = "TAC/TRM-LE/CA/BV-07-C"

#Region "BT Low Energy Transmitter Test Names for Bluetooth 5.0"

    ''' <summary>
    ''' Numbers 08 to 12 continue the LE transmitter series. The _2M suffix marks the block rather
    ''' than the rate: the descriptions for 09 and 11 refer to stable modulation, and the one for 09
    ''' to 1 Ms/s.
    ''' </summary>
    Public Const TM_NAME_LE_TRM_08_2M As String = "TP/TRM-LE/CA/BV-08-C"
    Public Const TM_NAME_LE_TRM_09_2M As String = "TP/TRM-LE/CA/BV-09-C"
    Public Const TM_NAME_LE_TRM_10_2M As String = "TP/TRM-LE/CA/BV-10-C"
    Public Const TM_NAME_LE_TRM_11_2M As String = "TP/TRM-LE/CA/BV-11-C"
    Public Const TM_NAME_LE_TRM_12_2M As String = "TP/TRM-LE/CA/BV-12-C"

    ''' <summary>
    ''' Numbers 13 and 14 carry _LR, and their descriptions name LE Coded with S=8, matching the
    ''' SEight member of LECoded. No S=2 transmitter case is declared.
    ''' </summary>
    Public Const TM_NAME_LE_TRM_13_LR As String = "TP/TRM-LE/CA/BV-13-C"
    Public Const TM_NAME_LE_TRM_14_LR As String = "TP/TRM-LE/CA/BV-14-C"

#End Region


    ' Bluetooth low energy Transmitter tests Descriptions names
    Public Const TM_DESCRIPTION_LE_TRM_01 As String = "LE Output Power at NOC"
    ''' <summary>
    ''' Descriptions are keyed by the same number as the identifiers. The pairs 01/02, 03/04 and
    ''' 06/07 are each one measurement taken at NOC and at EOC; 05 stands alone.
    ''' </summary>
    Public Const TM_DESCRIPTION_LE_TRM_02 As String = "LE Output Power at EOC"
    Public Const TM_DESCRIPTION_LE_TRM_03 As String = "LE In-band emissions at NOC"
    Public Const TM_DESCRIPTION_LE_TRM_04 As String = "LE In-band emissions at EOC"
    Public Const TM_DESCRIPTION_LE_TRM_05 As String = "LE Modulation characteristics"
    Public Const TM_DESCRIPTION_LE_TRM_06 As String = "LE Carrier frequency offset and drift at NOC"
    Public Const TM_DESCRIPTION_LE_TRM_07 As String = "LE Carrier frequency offset and drift at EOC"

#Region "BT Low Energy Transmitter Test Description for Bluetooth 5.0"
    Public Const TM_DESCRIPTION_LE_TRM_08_2M As String = "In-band emissions at 2 Ms/s"
    Public Const TM_DESCRIPTION_LE_TRM_09_2M As String = "Stable Modulation Characteristics at 1 Ms/s"
    Public Const TM_DESCRIPTION_LE_TRM_10_2M As String = "Modulation Characteristics at 2 Ms/s"
    Public Const TM_DESCRIPTION_LE_TRM_11_2M As String = "Stable Modulation Characterstics at 2 Ms/s"
    Public Const TM_DESCRIPTION_LE_TRM_12_2M As String = "Carrier frequency offset and drift at 2 Ms/s"

    Public Const TM_DESCRIPTION_LE_TRM_13_LR As String = "Modulation Characteristics, LE Coded (S=8)"
    Public Const TM_DESCRIPTION_LE_TRM_14_LR As String = "Carrier frequency offset and drift, LE Coded (S=8)"
#End Region
#End Region


#Region "BT Low Energy Receiver Tests and Description"
    ' Bluetooth low energy Receiver tests
    Public Const TM_NAME_LE_RCV_01 As String = "TP/RCV-LE/CA/BV-01-C"
    ''' <summary>
    ''' LE receiver identifiers use RCV-LE and pair with TM_DESCRIPTION_LE_RCV_nn. Numbers 01 and 02
    ''' are one sensitivity measurement taken at NOC and at EOC.
    ''' </summary>
    Public Const TM_NAME_LE_RCV_02 As String = "TP/RCV-LE/CA/BV-02-C"
    Public Const TM_NAME_LE_RCV_03 As String = "TP/RCV-LE/CA/BV-03-C"
    Public Const TM_NAME_LE_RCV_04 As String = "TP/RCV-LE/CA/BV-04-C"
    Public Const TM_NAME_LE_RCV_05 As String = "TP/RCV-LE/CA/BV-05-C"
    Public Const TM_NAME_LE_RCV_06 As String = "TP/RCV-LE/CA/BV-06-C"
    Public Const TM_NAME_LE_RCV_07 As String = "TP/RCV-LE/CA/BV-07-C"

    ' TAC Bluetooth low energy Receiver Tests
    Public Const TM_NAME_LE_RCV_01_TAC As String = "TAC/RCV-LE/CA/BV-01-C"
    ''' <summary>
    ''' The TAC receiver identifiers again cover 01 to 07 only, with 'TAC/' in place of 'TP/'.
    ''' </summary>
    Public Const TM_NAME_LE_RCV_02_TAC As String = "TAC/RCV-LE/CA/BV-02-C"
    Public Const TM_NAME_LE_RCV_03_TAC As String = "TAC/RCV-LE/CA/BV-03-C"
    Public Const TM_NAME_LE_RCV_04_TAC As String = "TAC/RCV-LE/CA/BV-04-C"
    Public Const TM_NAME_LE_RCV_05_TAC As String = "TAC/RCV-LE/CA/BV-05-C"
    Public Const TM_NAME_LE_RCV_06_TAC As String = "TAC/RCV-LE/CA/BV-06-C"
    Public Const TM_NAME_LE_RCV_07_TAC As String = "TAC/RCV-LE/CA/BV-07-C"


#Region "BT Low Energy Receiver Test Names for Bluetooth 5.0"

    ''' <summary>
    ''' Numbers 08 to 25 all carry _2M. Their descriptions form three runs of six: 08-13 at 2 Ms/s,
    ''' 14-19 with stable modulation index, and 20-25 with both. Each run has the order sensitivity,
    ''' C/I and selectivity, blocking, intermodulation, maximum input level, PER report integrity.
    ''' </summary>
    Public Const TM_NAME_LE_RCV_08_2M As String = "TP/RCV-LE/CA/BV-08-C"
    Public Const TM_NAME_LE_RCV_09_2M As String = "TP/RCV-LE/CA/BV-09-C"
    Public Const TM_NAME_LE_RCV_10_2M As String = "TP/RCV-LE/CA/BV-10-C"
    Public Const TM_NAME_LE_RCV_11_2M As String = "TP/RCV-LE/CA/BV-11-C"
    Public Const TM_NAME_LE_RCV_12_2M As String = "TP/RCV-LE/CA/BV-12-C"
    Public Const TM_NAME_LE_RCV_13_2M As String = "TP/RCV-LE/CA/BV-13-C"
    Public Const TM_NAME_LE_RCV_14_2M As String = "TP/RCV-LE/CA/BV-14-C"
    Public Const TM_NAME_LE_RCV_15_2M As String = "TP/RCV-LE/CA/BV-15-C"
    Public Const TM_NAME_LE_RCV_16_2M As String = "TP/RCV-LE/CA/BV-16-C"
    Public Const TM_NAME_LE_RCV_17_2M As String = "TP/RCV-LE/CA/BV-17-C"
    Public Const TM_NAME_LE_RCV_18_2M As String = "TP/RCV-LE/CA/BV-18-C"
    Public Const TM_NAME_LE_RCV_19_2M As String = "TP/RCV-LE/CA/BV-19-C"
    Public Const TM_NAME_LE_RCV_20_2M As String = "TP/RCV-LE/CA/BV-20-C"
    Public Const TM_NAME_LE_RCV_21_2M As String = "TP/RCV-LE/CA/BV-21-C"
    Public Const TM_NAME_LE_RCV_22_2M As String = "TP/RCV-LE/CA/BV-22-C"
    Public Const TM_NAME_LE_RCV_23_2M As String = "TP/RCV-LE/CA/BV-23-C"
    Public Const TM_NAME_LE_RCV_24_2M As String = "TP/RCV-LE/CA/BV-24-C"
    Public Const TM_NAME_LE_RCV_25_2M As String = "TP/RCV-LE/CA/BV-25-C"

    ''' <summary>
    ''' Numbers 26 to 37 carry _LR, and their descriptions alternate S=2 and S=8. Numbers 26-31
    ''' cover sensitivity, C/I and PER integrity, and 32-37 cover the same three with stable
    ''' modulation index. Blocking, intermodulation and maximum input level have no coded case.
    ''' </summary>
    Public Const TM_NAME_LE_RCV_26_LR As String = "TP/RCV-LE/CA/BV-26-C"
    Public Const TM_NAME_LE_RCV_27_LR As String = "TP/RCV-LE/CA/BV-27-C"
    Public Const TM_NAME_LE_RCV_28_LR As String = "TP/RCV-LE/CA/BV-28-C"
    Public Const TM_NAME_LE_RCV_29_LR As String = "TP/RCV-LE/CA/BV-29-C"
    Public Const TM_NAME_LE_RCV_30_LR As String = "TP/RCV-LE/CA/BV-30-C"
    Public Const TM_NAME_LE_RCV_31_LR As String = "TP/RCV-LE/CA/BV-31-C"
    Public Const TM_NAME_LE_RCV_32_LR As String = "TP/RCV-LE/CA/BV-32-C"
    Public Const TM_NAME_LE_RCV_33_LR As String = "TP/RCV-LE/CA/BV-33-C"
    Public Const TM_NAME_LE_RCV_34_LR As String = "TP/RCV-LE/CA/BV-34-C"
    Public Const TM_NAME_LE_RCV_35_LR As String = "TP/RCV-LE/CA/BV-35-C"
    Public Const TM_NAME_LE_RCV_36_LR As String = "TP/RCV-LE/CA/BV-36-C"
    Public Const TM_NAME_LE_RCV_37_LR As String = "TP/RCV-LE/CA/BV-37-C"

#End Region


#Region "BT Low Energy Receiver Tests Names and Description"
    ''' <summary>
    ''' The first seven LE receiver descriptions keep 'LE' as their first word. After the NOC/EOC
    ''' sensitivity pair, they follow the order that the later runs of six repeat.
    ''' </summary>
    Public Const TM_DESCRIPTION_LE_RCV_01 As String = "LE Receiver sensitivity at NOC"
    Public Const TM_DESCRIPTION_LE_RCV_02 As String = "LE Receiver sensitivity at EOC"
    Public Const TM_DESCRIPTION_LE_RCV_03 As String = "LE C/I and receiver selectivity performance"
    Public Const TM_DESCRIPTION_LE_RCV_04 As String = "LE Blocking performance"
    Public Const TM_DESCRIPTION_LE_RCV_05 As String = "LE Intermodulation performance"
    Public Const TM_DESCRIPTION_LE_RCV_06 As String = "LE Maximum input signal level"
    Public Const TM_DESCRIPTION_LE_RCV_07 As String = "LE PER Report Integrity"

#Region "BT Low Energy Receiver Tests and Description for Bluetooth 5.0"
    Public Const TM_DESCRIPTION_LE_RCV_08_2M As String = "Receiver sensitivity at 2 Ms/s"
    Public Const TM_DESCRIPTION_LE_RCV_09_2M As String = "C/I and Receiver Selectivity Performance at 2 Ms/s"
    Public Const TM_DESCRIPTION_LE_RCV_10_2M As String = "Blocking performance at 2 Ms/s"
    Public Const TM_DESCRIPTION_LE_RCV_11_2M As String = "Intermodulation performance at 2 Ms/s"
    Public Const TM_DESCRIPTION_LE_RCV_12_2M As String = "Maximum input signal level at 2 Ms/s"
    Public Const TM_DESCRIPTION_LE_RCV_13_2M As String = "PER Report Integrity at 2 Ms/s"

    ''' <summary>
    ''' Numbers 14 to 19 name the stable modulation index without a rate; only 20 to 25 name 2 Ms/s
    ''' as well.
    ''' </summary>
    Public Const TM_DESCRIPTION_LE_RCV_14_2M As String = "Receiver Sensitivity at NOC, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_15_2M As String = "C/I and Receiver Selectivity Performance, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_16_2M As String = "Blocking Performance, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_17_2M As String = "Intermodulation Performance, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_18_2M As String = "Maximum input signal level, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_19_2M As String = "PER Report Integrity, Stable Modulation Index"

    Public Const TM_DESCRIPTION_LE_RCV_20_2M As String = "Receiver sensitivity at 2 Ms/s, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_21_2M As String = "C/I and Receiver Selectivity Performance at 2 Ms/s, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_22_2M As String = "Blocking performance at 2 Ms/s, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_23_2M As String = "Intermodulation performance at 2 Ms/s, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_24_2M As String = "Maximum input signal level at 2 Ms/s, Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_25_2M As String = "PER Report Integrity at 2 Ms/s, Stable Modulation Index"


    ''' <summary>
    ''' Each measurement appears twice in a row, S=2 first and then S=8, the same order as
    ''' LECoded.STwo and LECoded.SEight.
    ''' </summary>
    Public Const TM_DESCRIPTION_LE_RCV_26_LR As String = "Receiver sensitivity, LE Coded (S=2)"
    Public Const TM_DESCRIPTION_LE_RCV_27_LR As String = "Receiver sensitivity, LE Coded (S=8)"
    Public Const TM_DESCRIPTION_LE_RCV_28_LR As String = "C/I and Receiver Selectivity Performance, LE Coded (S=2)"
    Public Const TM_DESCRIPTION_LE_RCV_29_LR As String = "C/I and Receiver Selectivity Performance, LE Coded (S=8)"
    Public Const TM_DESCRIPTION_LE_RCV_30_LR As String = "PER Report Integrity, LE Coded (S=2)"
    Public Const TM_DESCRIPTION_LE_RCV_31_LR As String = "PER Report Integrity, LE Coded (S=8)"

    Public Const TM_DESCRIPTION_LE_RCV_32_LR As String = "Receiver sensitivity, LE Coded (S=2), Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_33_LR As String = "Receiver sensitivity, LE Coded (S=8), Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_34_LR As String = "C/I and Receiver Selectivity Performance, LE Coded (S=2), Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_35_LR As String = "C/I and Receiver Selectivity Performance, LE Coded (S=8), Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_36_LR As String = "PER Report Integrity, LE Coded (S=2), Stable Modulation Index"
    Public Const TM_DESCRIPTION_LE_RCV_37_LR As String = "PER Report Integrity, LE Coded (S=8), Stable Modulation Index"

#End Region

#End Region

#End Region

    ''' <summary>
    ''' The two PHYS/TRX cases have their own identifier pattern. The name constants are declared 07
    ''' first and the descriptions 06 first, which makes no difference, since each pairs by its
    ''' _BV_nn_E suffix.
    ''' </summary>
    Public Const TM_NAME_TRX_BV_07_E As String = "TP/PHYS/TRX/BV-07-C"
    Public Const TM_NAME_TRX_BV_06_E As String = "TP/PHYS/TRX/BV-06-C"

    Public Const TM_DESCRIPTION_TRX_BV_06_E As String = "EDR Guard Time"
    Public Const TM_DESCRIPTION_TRX_BV_07_E As String = "EDR Synchronization Sequence and Trailer"


#Region "EDR Receiver tests"


    ' EDR Receiver tests (EDR 3M)
    Public Const TM_NAME_RCV_01 As String = "TP/RCV/CA/BV-01-C"
    ''' <summary>
    ''' Receiver identifiers follow TP/RCV/CA/BV-nn-C for 01 to 10 and pair by number with
    ''' TM_DESCRIPTION_RCV_nn.
    ''' </summary>
    Public Const TM_NAME_RCV_02 As String = "TP/RCV/CA/BV-02-C"
    Public Const TM_NAME_RCV_03 As String = "TP/RCV/CA/BV-03-C"
    Public Const TM_NAME_RCV_04 As String = "TP/RCV/CA/BV-04-C"
    Public Const TM_NAME_RCV_05 As String = "TP/RCV/CA/BV-05-C"
    Public Const TM_NAME_RCV_06 As String = "TP/RCV/CA/BV-06-C"
    Public Const TM_NAME_RCV_07 As String = "TP/RCV/CA/BV-07-C"
    Public Const TM_NAME_RCV_08 As String = "TP/RCV/CA/BV-08-C"
    Public Const TM_NAME_RCV_09 As String = "TP/RCV/CA/BV-09-C"
    Public Const TM_NAME_RCV_10 As String = "TP/RCV/CA/BV-10-C"

    ' TAC Test cases (EDR 3M)
    Public Const TM_NAME_RCV_01_TAC As String = "TAC/RCV/CA/BV-01-C"
    ''' <summary>
    ''' The TAC receiver identifiers cover all ten numbers, unlike the LE receiver set, which stops
    ''' at 07.
    ''' </summary>
    Public Const TM_NAME_RCV_02_TAC As String = "TAC/RCV/CA/BV-02-C"
    Public Const TM_NAME_RCV_03_TAC As String = "TAC/RCV/CA/BV-03-C"
    Public Const TM_NAME_RCV_04_TAC As String = "TAC/RCV/CA/BV-04-C"
    Public Const TM_NAME_RCV_05_TAC As String = "TAC/RCV/CA/BV-05-C"
    Public Const TM_NAME_RCV_06_TAC As String = "TAC/RCV/CA/BV-06-C"
    Public Const TM_NAME_RCV_07_TAC As String = "TAC/RCV/CA/BV-07-C"
    Public Const TM_NAME_RCV_08_TAC As String = "TAC/RCV/CA/BV-08-C"
    Public Const TM_NAME_RCV_09_TAC As String = "TAC/RCV/CA/BV-09-C"
    Public Const TM_NAME_RCV_10_TAC As String = "TAC/RCV/CA/BV-10-C"

#End Region


    ''' <summary>
    ''' These titles and the ones below are plain names, not identifiers in the TP/... pattern.
    ''' Their descriptions are TM_DESCRIPTION_BIST_CAL and TM_DESCRIPTION_RFC, declared after the
    ''' description regions.
    ''' </summary>
    Public Const TM_NAME_BIST_CAL As String = "Self Test and Internal Calibration"
    Public Const TM_NAME_RFC As String = "RF Path Compensation"

    ''' <summary>
    ''' RSE is the only case whose name and description are declared next to each other.
    ''' </summary>
    Public Const TM_NAME_RSE As String = "RSE"
    Public Const TM_DESCRIPTION_RSE As String = "Radiated Spurious Emissions"

    ''' <summary>
    ''' No description constant is declared for this name.
    ''' </summary>
    Public Const TM_NAME_SET_OUT As String = "Set OUT parameters"

#Region "BT SWITCHING UNIT - Test off RF path optimization "
    ''' <summary>
    ''' Its description is TM_DESCRIPTION_SSCU, in the matching region lower down; the two constant
    ''' names end differently, in _SSCU_TEST and _SSCU.
    ''' </summary>
    Public Const TM_NAME_SSCU_TEST As String = "SSCU Controller"
#End Region

    ''' <summary>
    ''' The prefix ends in ': ' so a regular description can follow it directly, for example
    ''' 'Testability Check: BR Output Power'.
    ''' </summary>
    Public Const TM_DESCRIPTION_PREFIX_TAC As String = "Testability Check: "

#Region "EDR regular tests descriptions"

#Region "EDR transmitter regular tests descriptions"

    ' EDR Transmitter tests
    Public Const TM_DESCRIPTION_TRM_01 As String = "BR Output Power"
    ''' <summary>
    ''' Descriptions 01 to 09 begin with 'BR' and 10 to 14 with 'EDR', so the text shows which rate
    ''' a transmitter case covers. Numbers 11 and 12 have no _SETB here, unlike their name
    ''' constants.
    ''' </summary>
    Public Const TM_DESCRIPTION_TRM_02 As String = "BR Power Density"
    Public Const TM_DESCRIPTION_TRM_03 As String = "BR Power Control"
    Public Const TM_DESCRIPTION_TRM_04 As String = "BR TX Output Spectrum Frequency Range"
    Public Const TM_DESCRIPTION_TRM_05 As String = "BR TX Output Spectrum 20 dB Bandwidth"
    Public Const TM_DESCRIPTION_TRM_06 As String = "BR TX Output Spectrum - Adjacent Channel Power"
    Public Const TM_DESCRIPTION_TRM_07 As String = "BR Modulation Characteristics"
    Public Const TM_DESCRIPTION_TRM_08 As String = "BR Initial Carrier Frequency Tolerance"
    Public Const TM_DESCRIPTION_TRM_09 As String = "BR Carrier Frequency Drift"
    Public Const TM_DESCRIPTION_TRM_10 As String = "EDR Relative Transmit Power"
    Public Const TM_DESCRIPTION_TRM_11 As String = "EDR Carrier Frequency Stability and Modulation Accuracy"
    Public Const TM_DESCRIPTION_TRM_12 As String = "EDR Differential Phase Encoding"
    Public Const TM_DESCRIPTION_TRM_13 As String = "EDR In-band Spurious Emissions"
    Public Const TM_DESCRIPTION_TRM_14 As String = "EDR Enhanced power control"

#End Region

#Region "EDR receiver regular tests descriptions"

    ' EDR Receiver tests
    Public Const TM_DESCRIPTION_RCV_01 As String = "BR Sensitivity Single-slot Packets"
    ''' <summary>
    ''' Receiver descriptions 01 to 06 begin with 'BR' and 07 to 10 with 'EDR'.
    ''' </summary>
    Public Const TM_DESCRIPTION_RCV_02 As String = "BR Sensitivity Multi-slot Packets"
    Public Const TM_DESCRIPTION_RCV_03 As String = "BR C/I Performance"
    Public Const TM_DESCRIPTION_RCV_04 As String = "BR Blocking Performance"
    Public Const TM_DESCRIPTION_RCV_05 As String = "BR Intermodulation Performance"
    Public Const TM_DESCRIPTION_RCV_06 As String = "BR Maximum Input Level"
    Public Const TM_DESCRIPTION_RCV_07 As String = "EDR Sensitivity"
    Public Const TM_DESCRIPTION_RCV_08 As String = "EDR BER Floor Performance"
    Public Const TM_DESCRIPTION_RCV_09 As String = "EDR C/I Performance"
    Public Const TM_DESCRIPTION_RCV_10 As String = "EDR Maximum Input Level"


#End Region

#End Region


    ' BIST Calibration and RFC tests
    Public Const TM_DESCRIPTION_BIST_CAL As String = "Built-in self test and instrument calibration"
    Public Const TM_DESCRIPTION_RFC As String = "Radio Frequency Path Compensation"

#Region "BT SWITCHING UNIT - Test off RF path optimization "
    Public Const TM_DESCRIPTION_SSCU As String = "Switching Unit (SSCU) Test"
#End Region

#End Region

    ' GUI state desparity
    Public Const EX_CALIBRATION_LOAD_FAIL As String = "ERROR: RF path compensation data has an error or is out of date. Please check the Path Compensation tab."
    ''' <summary>
    ''' Both messages start with 'ERROR:' and send the user to the path compensation data.
    ''' EX_CALIBRATION_LOAD_FAIL covers faulty or outdated data as a whole, and this one covers a
    ''' single missing point.
    ''' </summary>
    Public Const EX_CALIBRATION_VALUE_NOT_FOUND As String = "ERROR: Required RF path compensation data point is missing."

#Region " Exception messages "
    '***********************
    ' Exception
    '***********************
    Public Const ERROR_SIMULATED_LICENSE As String = "Your license only supports simulated test equipments."
    ''' <summary>
    ''' These two license texts begin with 'ERROR:', while ERROR_SIMULATED_LICENSE above has no tag,
    ''' though it states the same simulation-only limit.
    ''' </summary>
    Public Const ERR_LICENSE_KEY As String = "ERROR: Current license does not support this test case."
    Public Const ERR_SIMULATION_LICENSE_KEY As String = "ERROR: Current license supports simulation mode only."

#Region "Test Method Errors"

    '***********************
    ' Test Method Error-List Values directly used by the function on error
    '***********************

    Public Const ERR_MSG_NO_ERROR As String = "No error."
    ''' <summary>
    ''' The message ends with ': ' so the caught exception's text can be appended. ERR_MSG_NO_ERROR
    ''' just above, 'No error.' with a full stop, is what FindPowerDownTime and LoadOutDetails
    ''' return on success. GetReferenceLevel and SetReferenceLevel write 'No error' without one, so
    ''' the two cannot be matched by exact text.
    ''' </summary>
    Public Const ERR_MSG_UNEXPECTED As String = "ERROR: Unexpected error occurred: "
    Public Const ERR_MSG_INVALID_PARAMETER_TYPE As String = "ERROR: Invalid parameter type."
    Public Const ERR_MSG_UNKNOWN_PARAMETER_INDEX As String = "ERROR: Unknown parameter index."
    Public Const ERR_MSG_INVALID_TEST_MODE_DELAY As String = "ERROR: Invalid value for test mode delay."
    Public Const ERR_MSG_PATHCOMPENSATION_OUT_OF_DATE As String = "ERROR: RF path compensation data is out of date."
    Public Const ERR_MSG_INVALID_POWER_CONTROL_DELAY As String = "ERROR: Invalid value for power control delay."

    ''' <summary>
    ''' Three texts describe a missing OUT parameter file: this one, badoutpf in the declarations
    ''' file and ERR_MSG_XML_NOT_FOUND below. LoadOutDetails returns only the last one.
    ''' </summary>
    Public Const EX_OUT_PARAMETER_FILE_NOT_FOUND As String = "ERROR: Locating OUT parameter file: failed"
    Public Const EX_OUT_LOAD_FAIL As String = "ERROR: Loading OUT parameter file: failed"

    ''' <summary>
    ''' Unlike its neighbours, this text starts with a line break and has no 'ERROR:' tag, so it
    ''' prints on a line of its own when appended to other text.
    ''' </summary>
    Public Const EX_INSTRUMENTS_LOAD_FAIL As String = vbCrLf & "Loading instrument(s): failed --> Please check instrument configuration."
    Public Const EX_INSTRUMENTS_CONFIGURATION_UNKNOWN As String = "ERROR: Loading instrument configuration: failed"
    Public Const EX_INSTRUMENTS_CLOSE_FAIL As String = "ERROR: Closing instrument(s): failed"
    Public Const EX_TESTMODE_FAIL As String = "ERROR: OUT test mode: failed"
    Public Const EX_CBT_BT5_FAIL As String = "ERROR: The R&S CBT is not compatible with Bluetooth 5 test cases."

    ''' <summary>
    ''' OUT actions have two message forms for the same step, such as switch on, reset and test
    ''' preparation: an 'EMMI: ERROR: ... failed' text and a 'WARNING: ... canceled' text.
    ''' EX_SWITCH_OFF_FAIL breaks the pattern and reads 'ERROR: ... failed'.
    ''' </summary>
    Public Const EX_EMMI_SWITCH_ON_FAIL As String = "EMMI: ERROR: OUT Switch on: failed"
    Public Const EX_SWITCH_ON_FAIL As String = "WARNING: OUT Switch on: canceled"
    Public Const EX_RESET_FAIL As String = "WARNING: OUT reset: canceled"
    Public Const EX_EMMI_RESET_FAIL As String = "EMMI: ERROR: OUT reset: failed"
    Public Const EX_EMMI_TESTMODE_FAIL As String = "EMMI: ERROR: OUT test mode: failed"
    Public Const EX_EMMI_TEST_PREPARE As String = "EMMI: ERROR: OUT test preparation: failed"
    Public Const EX_TEST_PREPARE_FAIL As String = "WARNING: OUT test preparation: canceled"
    Public Const EX_EMMI_SWITCH_OFF_FAIL As String = "EMMI: ERROR: OUT Switch off: failed"
    Public Const EX_SWITCH_OFF_FAIL As String = "ERROR: OUT Switch off: failed"

    ''' <summary>
    ''' The direct TX/RX, extreme power and LE test-end steps use the same two forms: WARNING with
    ''' 'canceled' and EMMI with 'failed'. EX_OUT_WRONG_PATTERN stands alone with a plain 'ERROR:'
    ''' tag.
    ''' </summary>
    Public Const EX_OUT_WRONG_PATTERN As String = "ERROR: OUT: Selected payload pattern: not supported"
    Public Const EX_OUT_DIRECT_TX As String = "WARNING: Setting OUT direct TX mode: canceled"
    Public Const EX_EMMI_DIRECT_TX As String = "EMMI: ERROR: OUT: Activating direct TX mode: failed"
    Public Const EX_OUT_DIRECT_RX As String = "WARNING: OUT: Setting direct RX mode: canceled"
    Public Const EX_EMMI_DIRECT_RX As String = "EMMI: ERROR: OUT: Activating direct RX mode: failed"
    Public Const EX_OUT_EXTREME_POWER As String = "WARNING: Setting OUT extreme power level: canceled"
    Public Const EX_EMMI_OUT_LE_TEST_END As String = "EMMI: ERROR: OUT: Ending test: failed"
    Public Const EX_OUT_LE_TEST_END As String = "WARNING: Ending test on OUT side: canceled"

    ''' <summary>
    ''' These 'OUT: ERROR:' texts cover the same LE settings as the ERR_MSG_OUT_LE_* set declared
    ''' later, which words each failure as '... could not be set.'. Both sets exist, so changing the
    ''' wording for one step means checking both.
    ''' </summary>
    Public Const EX_LE_OUT_STANDART_CONNECTION As String = "OUT: ERROR: Standard connection: failed"
    Public Const EX_LE_OUT_TEST_MODE As String = "OUT: ERROR: Setting test mode: failed"
    Public Const EX_LE_OUT_TX_FREQ As String = "OUT: ERROR: Setting TX frequency: failed"
    Public Const EX_LE_OUT_RX_FREQ As String = "OUT: ERROR: Setting RX frequency: failed"
    Public Const EX_LE_OUT_HOPPING As String = "OUT: ERROR: Setting hopping mode: failed"
    Public Const EX_LE_OUT_WHITENING As String = "OUT: ERROR: Setting whitening mode: failed"
    Public Const EX_LE_OUT_DEWHITENING As String = "OUT: ERROR: Setting dewhitening mode: failed"
    Public Const EX_LE_OUT_PACKET_TYPE As String = "OUT: ERROR: Setting packet type: failed"
    Public Const EX_LE_OUT_PAYLOAD As String = "OUT: ERROR: Setting payload pattern or length: failed"
    Public Const EX_LE_OUT_MAX_POWER As String = "OUT: ERROR: Setting maximum output power: failed"
    Public Const EX_LE_OUT_MIN_POWER As String = "OUT: ERROR: Setting minimum output power: failed"

    ''' <summary>
    ''' HCI and 2-Wire responses get separate texts. Both end with a full stop and take no appended
    ''' value.
    ''' </summary>
    Public Const EX_OUT_HCI_RESPONSE_FAILED As String = "OUT: ERROR: Getting OUT's HCI response: failed."
    Public Const EX_OUT_2WIRE_RESPONSE_FAILED As String = "OUT: ERROR: Getting OUT's 2-Wire response: failed."

    ''' <summary>
    ''' Texts with the 'BT:' tag concern the Bluetooth tester; these carry CBT in the constant name
    ''' and BT in the text.
    ''' </summary>
    Public Const EX_CBT_POW_CTRL_STEPUP_FAIL As String = "BT: ERROR: Stepping up OUT power: failed"
    Public Const EX_CBT_POW_CTRL_STEPDOWN_FAIL As String = "BT: ERROR: Stepping down OUT power: failed"
    Public Const EX_CBT_BER_MEAS_TIME_OUT As String = "BT: ERROR: Completing BER measurement: failed"
    Public Const EX_CBT_REL_POW_MEAS_TIME_OUT As String = "BT: ERROR: Completing relative power measurement: failed"
    Public Const EX_CBT_PHASE_DIFF_MEAS_TIME_OUT As String = "BT: ERROR: Completing phase difference measurement: failed"
    Public Const EX_CBT_BER_MEAS_RESULT_FAIL As String = "BT: ERROR: Performing modulation measurement: failed"
    Public Const EX_CBT_GET_RESULT_FAIL As String = "BT: ERROR: Performing measurement: failed"

    ''' <summary>
    ''' ERR_MSG_NO_SU reports a missing Bluetooth Tester under the 'BT:' tag, while the
    ''' switching-unit texts further down use 'SU:'. The tag shows the instrument; the constant name
    ''' does not.
    ''' </summary>
    Public Const ERR_MSG_NO_SU As String = "BT: ERROR: Bluetooth Tester is missing in active instrument configuration."
    Public Const ERR_MSG_NO_INIT_BT As String = "BT: ERROR: Initialization of Bluetooth Tester: failed"

    Public Const ERR_MSG_LE_BT_MOD_CHAR_SET As String = "BT: ERROR: Settings for modulation characteristics measurement: failed"
    Public Const ERR_MSG_LE_BT_MOD_THRESHOLD_LIMIT As String = "BT: ERROR: Setting limit for threshold measurement: failed"
    Public Const ERR_MSG_LE_BT_MOD_NO_PACKETS As String = "BT: ERROR: Setting number of packets for measurement: failed"
    Public Const ERR_MSG_LE_BT_MOD_START_MEASUREMENT As String = "BT: ERROR: Starting modulation characteristics measurement: failed"
    Public Const ERR_MSG_LE_BT_MOD_MEASUREMENT_TIMEOUT As String = "BT: ERROR: Completing modulation characteristics measurement: failed"
    ''' <summary>
    ''' The two generator timeout texts differ only in their last word, 'retry' against 'failed'.
    ''' </summary>
    Public Const ERR_MSG_LE_BT_GENERATOR_TIMEOUT_RETRY As String = "BT: ERROR: Transmitting all packets: retry"
    Public Const ERR_MSG_LE_BT_GENERATOR_TIMEOUT As String = "BT: ERROR: Transmitting all packets: failed"
    Public Const ERR_MSG_LE_MOD_MEASUREMENT_F2_F1_Ratio As String = "ERROR: Calculating ratio of average freqency deviation (?ƒ2/?ƒ1): failed"

    Public Const ERR_MSG_LE_BT_CONNECTION As String = "BT: ERROR: Connection initialization failed."
    Public Const ERR_MSG_LE_BT_HOPPING As String = "BT: ERROR: Setting hopping mode: failed"
    Public Const EX_LE_BT_TEST_MODE As String = "BT: ERROR: Setting test mode: failed"
    Public Const ERR_MSG_LE_BT_PER_START_MEASUREMENT As String = "BT: ERROR: Starting PER measurement: failed"
    Public Const ERR_MSG_LE_BT_PER_MEAS_TIME_OUT As String = "BT: ERROR: Completing PER measurement: failed"

    ''' <summary>
    ''' The message ends with ': ' so the value the OUT returned can be appended.
    ''' </summary>
    Public Const ERR_MSG_LE_OUT_PER_WRONG_RETURN_VALUE As String = "OUT: ERROR: Invalid returned number of received packets: "

    Public Const ERR_MSG_NO_INIT_OUT As String = "OUT: ERROR: Initialization of Object Under Test: failed"
    Public Const ERR_MSG_NO_OUT As String = "OUT: ERROR: Object Under Test is missing in active instrument configuration."

    ''' <summary>
    ''' These are the 'SU:' texts; EX_INSTRUMENT_SW_RESET_FAIL belongs to this group by its tag,
    ''' despite its EX_ name.
    ''' </summary>
    Public Const ERR_MSG_NO_SSCU As String = "SU: ERROR: Switching Unit is missing in active instrument configuration."
    Public Const ERR_MSG_NO_INIT_SU As String = "SU: ERROR: Initialization of Switching Unit: failed"
    Public Const ERR_MSG_SU_CONFIG As String = "SU: ERROR: Configuration of Switching Unit: failed"
    Public Const EX_INSTRUMENT_SW_RESET_FAIL As String = "SU: ERROR: Reset of switching unit: failed"

    ''' <summary>
    ''' These are the 'SA:' texts for the signal analyzer. ERR_MSG_NO_POWER_DOWN_RAMP is what
    ''' FindPowerDownTime returns when its forward scan reaches the end of the trace without a drop
    ''' of more than 30.
    ''' </summary>
    Public Const ERR_MSG_READ_TRACE As String = "SA: ERROR: Read out of trace data from signal analyzer: failed"
    Public Const ERR_MSG_NO_INIT_SIG_ANA As String = "SA: ERROR: Initialization of signal analyzer: failed"
    Public Const ERR_MSG_RESET_SA As String = "SA: ERROR: Reset of signal analyzer: failed"
    Public Const ERR_MSG_NO_SIG_ANA As String = "SA: ERROR: Signal analyzer is missing in active instrument configuration."
    Public Const ERR_MSG_NO_POWER_DOWN_RAMP As String = "SA: ERROR: Locating power-down ramp of transmitter: failed (tried 10 times)"
    ''' <summary>
    ''' ERR_MSG_FIND_REF_LEVEL carries the 'SA:' tag. GetReferenceLevel writes its own literal text
    ''' instead when the measured level is too low.
    ''' </summary>
    Public Const ERR_MSG_FIND_REF_LEVEL As String = "SA: ERROR: Locating reference signal: failed"
    Public Const ERR_MSG_IQDATA As String = "SA: ERROR: Copying IQ data from the signal analyzer: failed"

    ''' <summary>
    ''' The low-frequency generator texts use 'SG_L:' and the high-frequency ones 'SG_H:'.
    ''' ERR_MSG_NO_INIT_SIG_GEN further down has no tag.
    ''' </summary>
    Public Const ERR_MSG_NO_SIG_GEN As String = "SG_L: ERROR: Signal Generator is missing in active instrument configuration."
    Public Const ERR_MSG_NO_INIT_SIG_GEN_HIGH As String = "SG_H: ERROR: Initialization of Signal Generator for high frequencies: failed"

    ''' <summary>
    ''' These are the 'PM:' texts for a missing power meter and for its failed initialization.
    ''' </summary>
    Public Const ERR_MSG_NO_PM As String = "PM: ERROR: Power Meter is missing in active instrument configuration."
    Public Const ERR_MSG_NO_INIT_PM As String = "PM: ERROR: Initialization of Power Meter: failed"

    Public Const ERR_MSG_OUT_LE_CONNECTION As String = "OUT: ERROR: Connection initialization failed."

    Public Const ERR_MSG_OUT_LE_TESTMODE As String = "OUT: ERROR: Test Mode could not be set."
    Public Const ERR_MSG_OUT_LE_HOPPING As String = "OUT: ERROR: Hopping Mode could not be set."
    Public Const ERR_MSG_OUT_LE_TX_FREQ As String = "OUT: ERROR: TX frequency could not be set."
    Public Const ERR_MSG_OUT_LE_RX_FREQ As String = "OUT: ERROR: RX frequency could not be set."
    Public Const ERR_MSG_OUT_LE_WHITENING As String = "OUT: ERROR: Whitening Mode could not be set."
    Public Const ERR_MSG_OUT_LE_PACKETTYPE As String = "OUT: ERROR: Packet Type could not be set."
    Public Const ERR_MSG_OUT_LE_PAYLOAD As String = "OUT: ERROR: Payload Pattern or Length could not be set."

    ''' <summary>
    ''' From here on, the texts carry only 'ERROR:' and no instrument tag.
    ''' </summary>
    Public Const ERR_MSG_CONNECTION_FAILED As String = "ERROR: Connection to OUT: failed"
    Public Const ERR_MSG_USER_CANCEL As String = "ERROR: Test method aborted by the user."
    Public Const ERR_MSG_TEST_MODE_FAILED As String = "ERROR: Test Mode of OUT: failed"
    Public Const ERR_MSG_OPERATING_FREQUENCY As String = "ERROR: Could not set the Operating Frequency."
    Public Const ERR_MSG_NO_RSP As String = "ERROR: Step Attenuator is missing in active instrument configuration."
    Public Const ERR_MSG_NO_INIT_RSP As String = "ERROR: Could not initialize the RSP Step Attenuator."
    ''' <summary>
    ''' ERR_MSG_RSP_CONFIG ends with ': ' so a detail can be appended; its neighbours end with a
    ''' full stop.
    ''' </summary>
    Public Const ERR_MSG_RSP_CONFIG As String = "ERROR: Could not configure Step Attenuator: "
    Public Const ERR_MSG_BURST_TOO_SHORT As String = "ERROR: Captured burst too short."
    ''' <summary>
    ''' FindPowerDownTime returns this when ReadTimeTrace reports failure, before any trace sample
    ''' is looked at.
    ''' </summary>
    Public Const ERR_MSG_BURST_NOT_FOUND As String = "ERROR: Reading of spectrum analyzer trace: failed"
    Public Const ERR_MSG_INVALID_PACKET_TYPE As String = "ERROR: Invalid packet type."
    Public Const ERR_MSG_NO_EDR_BURST As String = "ERROR: Calculation of Unmodulated part: failed"
    Public Const ERR_MSG_WRONG_TESTMODE As String = "ERROR: Wrong Test Mode selected."
    Public Const ERR_MSG_NO_INIT_SIG_GEN As String = "ERROR: Initialization of signal generator: failed"
    Public Const ERR_MSG_HCI_EVENT_TIMEOUT As String = "ERROR: Timeout while waiting for HCI Event to be received."
    Public Const ERR_MSG_INVALID_CHANNEL As String = "ERROR: Invalid radio frequency channel."
    Public Const ERR_MSG_CLOSE_CONNECTION As String = "ERROR: Unable to disconnect the ACL link with the OUT."
    ''' <summary>
    ''' LoadOutDetails returns this when creating the OUT folder throws.
    ''' </summary>
    Public Const ERR_MSG_OUT_FOLDER As String = "ERROR: Could not create folder for OUT code."
    ''' <summary>
    ''' LoadOutDetails returns this both when loading throws and when loading yields Nothing. It
    ''' returns the text unchanged, so the message ends in ': ' with nothing after it.
    ''' </summary>
    Public Const ERR_MSG_XML_READ As String = "ERROR: Could not read xml data file: "
    ''' <summary>
    ''' LoadOutDetails returns this when the folder exists, or was just created, but holds no file
    ''' named after the code with '.xml'.
    ''' </summary>
    Public Const ERR_MSG_XML_NOT_FOUND As String = "ERROR: OUT parameter file not found."
    Public Const ERR_MSG_XML_WRITE As String = "ERROR: Could not write xml data file."
    Public Const ERR_MSG_LOAD_INSTRUMENT_FAIL As String = "ERROR: Fail to load test instrument."
    ''' <summary>
    ''' The three start/stop texts cover average-power ranges, measurement frequencies and
    ''' interferer frequencies. For the interferer case, WARNING_INTERFERER_FREQ_RANGE_DEFAULT is
    ''' the warning form that announces a reset to defaults.
    ''' </summary>
    Public Const ERR_MSG_WRONG_START_STOP_POWER As String = "ERROR: Incorrect values selected for average power measurement start or stop."
    Public Const ERR_MSG_WRONG_START_STOP_FREQ As String = "ERROR: Incorrect values selected for measurement start or stop frequency."
    Public Const ERR_MSG_WRONG_START_STOP_INTERFERER_FREQ As String = "ERROR: Incorrect values selected for interference start or stop frequency."
    Public Const ERR_MSG_UNMO_PART As String = "ERROR: IQ analysis failed."

#End Region


    ''' <summary>
    ''' The EPC text concerns the same case as PowerControlResponse.EPC_Not_Supported in the
    ''' declarations file.
    ''' </summary>
    Public Const ERR_MSG_BT_POWER_CONTROL_STATE As String = "BT: ERROR: Reading OUT power control state: failed"
    Public Const ERR_MSG_BT_EPC_NOT_SUPPORTED_FEATURE As String = "BT: ERROR: OUT indicates that it does not support Enhanced Power Control (EPC)."

#End Region

#Region " Messages "
    '***********************
    ' Messages
    '***********************
    ' General Messages
    Public Const USR_MSG_MHZ As String = " MHz"
    ''' <summary>
    ''' Unit suffixes start with a space so they can follow a formatted number directly. The
    ''' _NoSpace variants are for places where no separator is wanted, such as the 'kHz/kHz' ratio.
    ''' </summary>
    Public Const USR_MSG_MBPS As String = " Mbps"
    Public Const USR_MSG_BYTES As String = " Bytes"

    Public Const USR_MSG_KHZ As String = " kHz"
    Public Const USR_MSG_KHZ_NoSpace As String = "kHz"
    Public Const USR_MSG_KHZ_KHZ_NoSpace As String = "kHz/kHz"

    Public Const USR_MSG_DBM As String = " dBm"
    Public Const USR_MSG_DB As String = " dB"
    Public Const USR_MSG_MW As String = " mW"
    ''' <summary>
    ''' Both microsecond suffixes contain the µ sign, which lies outside ASCII.
    ''' </summary>
    Public Const USR_MSG_USEC As String = " µsec"
    Public Const USR_MSG_SEC As String = " sec"
    Public Const USR_MSG_USEC_NoSpace As String = "µsec"

    Public Const USR_MSG_PERCENT As String = " %"
    Public Const USR_MSG_PERCENT_NoSpace As String = "%"

    Public Const USR_MSG_V As String = " V"
    Public Const USR_MSG_A As String = " A"

    ''' <summary>
    ''' PowerLevels has no entry for PowerLevel.Default_Power; this is the text declared for that
    ''' choice.
    ''' </summary>
    Public Const USR_MSG_DEFAULT_POWER As String = "Default Power"

    Public Const UNIT_BITS_PER_PACKET As String = " Bit(s)/Packet"
    ''' <summary>
    ''' Each EMMI HCI text ends with a space so its parameters can be appended.
    ''' </summary>
    Public Const EMMI_HCI_LE_TRANSMITTER_TEST As String = "BLE_Transmitter_Test "
    Public Const EMMI_HCI_LE_RECEIVER_TEST As String = "BLE_Receiver_Test "
    Public Const EMMI_HCI_LE_TEST_END As String = "BLE_Test_End "
    Public Const EMMI_HCI_LE_TRANSMIT_MAX_POWER As String = "BLE_Max_Power "
    Public Const EMMI_HCI_LE_TRANSMIT_MIN_POWER As String = "BLE_Min_Power "

    Public Const USR_MSG_CONNECTION_SUCCESS As String = "Connection to OUT: established"
    Public Const USR_MSG_BT_STANDARD_CONNECTION_OK As String = "BT: Standard RF connection to OUT: established"
    Public Const USR_MSG_BT_RF_CONNECTION_REMAINED As String = "BT: RF connection to OUT: remained"
    Public Const USR_MSG_TEST_METHOD_STARTED As String = "Test Method Started."
    Public Const USR_MSG_PACKET_TYPE As String = "Packet Type: "
    Public Const USR_MSG_BD_ADDR As String = "BD_ADDR: "
    ''' <summary>
    ''' The message starts with a space because it follows a packet-type name to form one sentence.
    ''' </summary>
    Public Const USR_MSG_ONLY_EDR_PACKET As String = " is not valid for this test method. Only EDR packet types are permitted."
    ''' <summary>
    ''' This one also starts with a space, for the address in front. The example shows '0x' and
    ''' twelve hex digits; ValidHexNumber accepts such a string, but it checks only the characters,
    ''' not their number.
    ''' </summary>
    Public Const USR_MSG_INVALID_BD_ADDR As String = " is not in the form of a valid Bluetooth device address (0x123456789ABC)."
    Public Const USR_MSG_INIT_INSTRUMENTS As String = "Initialization of instruments..."
    ''' <summary>
    ''' These four begin with ': ' so an instrument name can be placed in front.
    ''' </summary>
    Public Const USR_MSG_SU_INIT_OK As String = ": Bluetooth Signaling Unit initialized: OK."
    Public Const USR_MSG_SSCU_INIT_OK As String = ": Switching Unit initialized: OK."
    Public Const USR_MSG_RSP_INIT_OK As String = ": RSP Step Attenuator initialized: OK."
    Public Const USR_MSG_OUT_INIT_OK As String = ": Object Under Test initialized: OK."
    Public Const USR_MSG_INIT_INSTRUMENTS_DONE As String = "Instrument initialization done!"
    Public Const USR_MSG_OUT_READY_FOR_TEST As String = "OUT: Test mode: ready for testing: OK."
    Public Const USR_MSG_EDUTM As String = "Enable 'Device Under Test Mode' in the OUT."
    ''' <summary>
    ''' This is the title of the message box raised by PressKeyToContinue, whose prompt is
    ''' USR_MSG_CLICK_OK.
    ''' </summary>
    Public Const USR_MSGBOX_TITLE As String = "LorroTro® Bluetooth RF Test Solution"
    Public Const USR_MSG_CONNECTION_OK As String = "Test Mode connection established with the OUT."
    Public Const USR_MSG_OMEGA_I As String = "Measured initial frequency error: "
    Public Const USR_MSG_FSK_PART As String = "Average power over 80% of the FSK Part: "
    Public Const USR_MSG_PSK_PART As String = "Average power over 80% of the PSK Part: "
    Public Const USR_MSG_BURST_POWER As String = "Average power of the Bluetooth burst: "
    Public Const USR_MSG_MAX_BURST_POWER As String = "Maximum power of the Bluetooth burst: "
    ''' <summary>
    ''' The note explains a result where the mW and dBm comparisons disagree; the mW limit decides.
    ''' </summary>
    Public Const USR_MSG_OVERALL_LIMIT_MW As String = "Note: The test limits stated in mW and dBm are not always exactly identical, therefore the test limit in mW applies."
    Public Const USR_MSG_SU_CONFIG_OK As String = "SU: RF path configuration: OK."

    ''' <summary>
    ''' Every 'is set to: ' text ends with a colon and a space for the value that was applied.
    ''' </summary>
    Public Const USR_MSG_OUT_TESTMODE As String = "OUT: Test mode is set to: "
    Public Const USR_MSG_OUT_TX_FREQ As String = "OUT: TX frequency is set to: "
    Public Const USR_MSG_OUT_RX_FREQ As String = "OUT: RX frequency is set to: "
    Public Const USR_MSG_OUT_HOPPING As String = "OUT: Hopping is set to: "
    Public Const USR_MSG_OUT_WHITENING As String = "OUT: Whitening is set to: "
    Public Const USR_MSG_OUT_DEWHITENING As String = "OUT: Dewhitening is set to: "
    Public Const USR_MSG_OUT_PACKET_TYPE As String = "OUT: Packet Type is set to: "
    Public Const USR_MSG_OUT_PAYLOAD As String = "OUT: Payload pattern is set to: "
    Public Const USR_MSG_OUT_PAYLOAD_LENGTH As String = "OUT: Payload length is set to: "
    Public Const USR_MSG_OUT_OUTPUT_POWER As String = "OUT: Output power is set to: "
    Public Const USR_MSG_OUT_LECODED As String = "OUT: LE Coded is set to: "

    Public Const USR_MSG_OUT_MSGBOX_USER_INTERACTION As String = "OUT: User Interaction needed"
    Public Const USR_MSG_OUT_MSGBOX_SWITCH_ON As String = "OUT: Please switch OUT: On"
    Public Const USR_MSG_OUT_MSGBOX_SWITCH_OFF As String = "OUT: Please switch OUT: Off"
    Public Const USR_MSG_OUT_MSGBOX_RESET As String = "OUT: Please reset the OUT."
    Public Const USR_MSG_OUT_MSGBOX_TEST_PREPARE As String = "OUT: Please put the OUT in to Test Mode"
    ''' <summary>
    ''' The direct TX/RX prompts end with a line break so the parameter list starts on a new line.
    ''' </summary>
    Public Const USR_MSG_OUT_MSGBOX_DIRECT_TX As String = "OUT: Please set OUT to direct TX mode with following parameters:" & vbCrLf
    Public Const USR_MSG_OUT_MSGBOX_DIRECT_RX As String = "OUT: Please set OUT to direct RX mode with following parameters:" & vbCrLf
    Public Const USR_MSG_OUT_MSGBOX_EXTREME_POWER As String = "OUT: Please set OUT to following power level: "
    Public Const USR_MSG_OUT_MSGBOX_LE_TEST_END As String = "OUT: Please end the current test on the OUT side"
    ''' <summary>
    ''' This prompt asks the operator to type a packet count into an input box.
    ''' ERR_MSG_LE_OUT_PER_WRONG_RETURN_VALUE is the text for an invalid returned count.
    ''' </summary>
    Public Const USR_MSG_OUT_MSGBOX_LE_TEST_END_WITH_RESULT As String = "OUT: Please end the current test on OUT side and enter the number of received packets into the input box."

    Public Const USR_MSG_BT_OUTPUT_POWER As String = "BT: OUT output power is set to: "
    Public Const USR_MSG_BT_OUT_PIN As String = "BT: Authorization via PIN code: "
    Public Const USR_MSG_BT_NETWORK_CONFIGURED As String = "BT: Configuration of Bluetooth signaling unit: OK."
    Public Const USR_MSG_BT_TRANSMIT_POWER As String = "BT: TX power level is set to: "
    Public Const USR_MSG_BT_PACKET_TYPE As String = "BT: Packet type is set to: "
    Public Const USR_MSG_BT_CODING As String = "BT: Packet coding is set to: "
    Public Const USR_MSG_BT_SMI As String = "BT: Stable Modulation Index is set to: "
    Public Const USR_MSG_BT_TEST_MODE As String = "BT: Test mode is set to: "
    Public Const USR_MSG_BT_HOPPING As String = "BT: Hopping mode is set to: "
    Public Const USR_MSG_BT_WHITENING As String = "BT: Whitening mode is set to: "
    Public Const USR_MSG_BT_PAYLOAD_PATTERN As String = "BT: Payload pattern is set to: "
    Public Const USR_MSG_BT_PAYLOAD_LENGTH As String = "BT: Payload length is set to: "
    Public Const USR_MSG_BT_TRANSMIT_FREQ As String = "BT: Transmit frequency is set to: "
    Public Const USR_MSG_BT_RECEIVE_FREQ As String = "BT: Receive frequency is set to: "
    Public Const USR_MSG_LE_BT_PRESET As String = "BT: Equipment presetting for Bluetooth low energy testing: OK."
    Public Const USR_MSG_LE_BT_MOD_CHAR_SET As String = "BT: Modulation characteristics settings configured for payload pattern: "
    Public Const USR_MSG_LE_BT_MOD_CHAR_THRESHOLD_LIMIT As String = "BT: Threshold limit measurement is set to: "
    Public Const USR_MSG_LE_BT_MOD_CHAR_START_PAYLOAD As String = "BT: Measurement performing for payload pattern: "
    Public Const USR_MSG_LE_BT_MOD_CHAR_NO_PACKETS As String = "BT: Number of packets for measurement is set to: "
    Public Const USR_MSG_LE_BT_PER_LIMIT As String = "BT: Limit for PER measurement is set to: "
    Public Const USR_MSG_BT_NUMBER_BER As String = "BT: Number of bits for BER set to: "
    Public Const USR_MSG_LE_BT_DIRTY_TRANSMITTER As String = "BT: Dirty transmitter is set to: "
    Public Const USR_MSG_LE_BT_CORRUPTED_CRC As String = "BT: Corruption of CRC is set to: "
    Public Const USR_MSG_BT_DELAYEDLOOPBACK As String = "BT: Delayed loopback is set to: "

    Public Const USR_MSG_LE_BT_PER_MEASUREMENT_START As String = "BT: PER Measurement started"
    ''' <summary>
    ''' The stop texts end with a line break, and the failed form for direct RX, despite its 'OUT:
    ''' ERROR:' prefix, ends the same way as the OK forms.
    ''' </summary>
    Public Const USR_MSG_LE_OUT_STOP_TRANSMITTER As String = "OUT: Stopping direct TX mode: OK." & vbCrLf
    Public Const USR_MSG_LE_OUT_STOP_REVEIVER As String = "OUT: Stopping direct RX mode: OK." & vbCrLf
    Public Const ERR_MSG_LE_OUT_STOP_REVEIVER As String = "OUT: ERROR: Stopping direct RX mode: failed" & vbCrLf

    Public Const ERR_MSG_LE_BT_RX_FREQ As String = "BT: ERROR: Setting RX frequency: failed"
    Public Const ERR_MSG_LE_BT_TX_FREQ As String = "BT: ERROR: Setting TX frequency: failed"
    Public Const ERR_MSG_LE_BT_WHITENING As String = "BT: ERROR: Setting whitening mode: failed"
    Public Const ERR_MSG_LE_BT_PACKETTYPE As String = "BT: ERROR: Setting packet type: failed"
    Public Const ERR_MSG_LE_BT_ENCODING As String = "BT: ERROR: Setting packet encoding: failed"
    Public Const ERR_MSG_LE_BT_TX_POWER As String = "BT: ERROR: Setting TX power: failed"
    Public Const ERR_MSG_LE_BT_PAYLOAD_PATTERN As String = "BT: ERROR: Setting payload pattern: failed"
    Public Const ERR_MSG_LE_BT_TRANSMITTER As String = "BT: ERROR: Setting transmitter: failed"
    Public Const ERR_MSG_LE_BT_PER_DELAY As String = "BT: ERROR: Setting delay for PER measurement: failed"
    Public Const ERR_MSG_LE_BT_PER_TESTSET As String = "BT: ERROR: Setting test set for PER measurement: failed"
    Public Const ERR_MSG_LE_BT_PER_LIMIT As String = "BT: ERROR: Setting limit for PER measurement: failed"
    Public Const ERR_MSG_LE_BT_PER_REPETITION As String = "BT: ERROR: Setting repetition value for PER measurement: failed"
    Public Const ERR_MSG_LE_BT_DIRTY_TRANSMITTER As String = "BT: ERROR: Setting dirty transmitter: failed"
    Public Const ERR_MSG_LE_BT_CORRUPTED_CRC As String = "BT: ERROR: Setting corrupted CRC: failed"
    Public Const ERR_MSG_LE_BT_PER_NO_OF_PACKETS As String = "BT: ERROR: Setting number of packets for PER measurement: failed"

    ''' <summary>
    ''' These are two halves of one message: _1 goes before an attempt count and _2 after it, giving
    ''' for example 'SA: ERROR: 5 attempts to capture a valid burst for power measurement: failed'.
    ''' </summary>
    Public Const ERR_MSG_SA_TRACE_BURST_CHECK_1 As String = "SA: ERROR: "
    Public Const ERR_MSG_SA_TRACE_BURST_CHECK_2 As String = " attempts to capture a valid burst for power measurement: failed"
    ''' <summary>
    ''' Generator steps come in ERR_ and USR_ pairs with the same wording, ending in 'failed' and
    ''' 'OK.' or with ': ' before the value that was set.
    ''' </summary>
    Public Const ERR_MSG_SG_L_RESET As String = "SG_L: ERROR: Resetting low frequencies signal generator: failed"
    Public Const ERR_MSG_SG_L_REF_FREQ As String = "SG_L: ERROR: Setting reference signal source: failed"
    Public Const ERR_MSG_SG_L_DM_STATE As String = "SG_L: ERROR: Setting digital modulation state: failed"
    Public Const ERR_MSG_SG_L_DM_SYMBOL_RATE As String = "SG_L: ERROR: Setting symbol rate: failed"
    Public Const ERR_MSG_SG_L_DM_MODULATION As String = "SG_L: ERROR: Setting modulation: failed"
    Public Const ERR_MSG_SG_L_DM_PAYLOAD_PATTERN As String = "SG_L: ERROR: Setting payload pattern: failed"
    Public Const ERR_MSG_SG_L_DM_CONTROL_STATE As String = "SG_L: ERROR: Setting control state: failed"
    Public Const ERR_MSG_SG_L_RF_ON As String = "SG_L: ERROR: Switching RF on: failed"
    Public Const USR_MSG_SG_L_RESET As String = "SG_L: Resetting low frequencies signal generator: OK."
    Public Const USR_MSG_SG_L_RF_SWITCH_ON As String = "SG_L: Switching RF on: OK."
    Public Const USR_MSG_SG_L_DM_SYMBOL_RATE As String = "SG_L: Symbol rate is set to: "
    Public Const USR_MSG_SG_L_DM_MODULATION As String = "SG_L: Modulation is set to: "
    Public Const USR_MSG_SG_L_DM_PAYLOAD_PATTERN As String = "SG_L: Payload pattern is set to: "
    Public Const ERR_MSG_SG_H_RESET As String = "SG_H: ERROR: Resetting high frequencies signal generator: failed"
    Public Const ERR_MSG_SG_H_REF_FREQ As String = "SG_H: ERROR: Setting reference signal source: failed"
    Public Const ERR_MSG_SG_H_DM_STATE As String = "SG_H: ERROR: Setting of digital modulation state: failed"
    Public Const USR_MSG_SG_H_RESET As String = "SG_H: Resetting high frequencies signal generator: OK."
    Public Const USR_MSG_SG_H_RF_SWITCH_ON As String = "SG_H: Switching RF on: OK."
    ''' <summary>
    ''' The SA progress texts end in ': ' for the applied setting. USR_MSG_SA_REF_LEVEL fits the
    ''' RefLevel that GetReferenceLevel and SetReferenceLevel return.
    ''' </summary>
    Public Const USR_MSG_SA_REF_LEVEL As String = "SA: Reference level measured to be: "
    Public Const USR_MSG_SA_UNMO_PART As String = "SA: Measured length of unmodulated part: "
    Public Const USR_MSG_SA_CENTER_FREQ As String = "SA: Center frequency is set to: "
    Public Const USR_MSG_SA_FREQ_SPAN As String = "SA: Frequency span is set to: "
    Public Const USR_MSG_SA_RBW As String = "SA: Resolution bandwidth is set to: "
    Public Const USR_MSG_SA_VBW As String = "SA: Video bandwidth is set to: "
    Public Const USR_MSG_SA_SWEEP_TIME As String = "SA: Sweep time is set to: "
    Public Const USR_MSG_SA_SWEEP_COUNT As String = "SA: Sweep count is set to: "
    Public Const USR_MSG_SA_DETECTOR As String = "SA: Detector is set to: "
    Public Const USR_MSG_SA_TRACE_MODE As String = "SA: Trace mode is set to: "
    Public Const USR_MSG_SA_TRIGGER As String = "SA: Trigger is set to: "
    ''' <summary>
    ''' The first two reset texts start with ': ' so a name can go in front, while
    ''' USR_MSG_RESET_SKIP carries its own 'OUT:' tag.
    ''' </summary>
    Public Const USR_MSG_RESET As String = ": OUT reset: OK."                       'RA
    Public Const USR_MSG_RESET_FAILED As String = ": OUT reset: failed"             'RE
    Public Const USR_MSG_RESET_SKIP As String = "OUT: OUT reset: skipped"

#Region "BT EDR"
    ''' <summary>
    ''' Each of these OUT setup steps has four outcome texts, OK, failed, skipped and skipped
    ''' manual, all starting with ': ' for a prefix.
    ''' </summary>
    Public Const USR_MSG_SET_EVENT_FILTER As String = ": Set event filter: OK."                 'RA
    Public Const USR_MSG_SET_EVENT_FILTER_FAILED As String = ": Set event filter: failed"       'RE
    Public Const USR_MSG_SET_EVENT_FILTER_SKIP As String = ": Set event filter: skipped."       'SK
    Public Const USR_MSG_SET_EVENT_FILTER_MANUALSKIP As String = ": Set event filter: skipped manual."

    Public Const USR_MSG_WRITE_SCAN_ENABLE As String = ": Write scan enable: OK."                 'RA
    Public Const USR_MSG_WRITE_SCAN_ENABLE_FAILED As String = ": Write scan enable: failed"       'RE
    Public Const USR_MSG_WRITE_SCAN_ENABLE_SKIP As String = ": Write scan enable: skipped"       'SK
    Public Const USR_MSG_WRITE_SCAN_ENABLE_MANUALSKIP As String = ": Write scan enable: skipped manual."

#End Region

    ''' <summary>
    ''' The OK and skipped test-mode texts end with a line break. The failed form does not, and it
    ''' spells 'testmode' as one word.
    ''' </summary>
    Public Const USR_MSG_TESTMODE As String = ": OUT set under test mode: OK." & vbCrLf                 'RA
    Public Const USR_MSG_TESTMODE_FAILED As String = ": OUT set under testmode: failed"                 'RE
    Public Const USR_MSG_TESTMODE_SKIPPED As String = "OUT: OUT set under test mode: skipped" & vbCrLf
    Public Const USR_MSG_SWITCH_ON As String = ": OUT switch on: OK."
    Public Const USR_MSG_SWITCH_ON_SKIP As String = "OUT: OUT switch on: skipped"
    Public Const USR_MSG_SWITCH_ON_FAILED As String = ": OUT switch on: failed"
    Public Const USR_MSG_SWITCH_OFF As String = ": OUT switch off: OK."
    Public Const USR_MSG_SWITCH_OFF_FAILED As String = ": OUT switch off: failed"
    Public Const USR_MSG_SWITCH_OFF_SKIP As String = "OUT: OUT switch off: skipped"
    ''' <summary>
    ''' The EMMI variants carry the 'EMMI:' tag except the two _SKIP texts, which start directly
    ''' with 'OUT'.
    ''' </summary>
    Public Const USR_MSG_EMMI_SWITCH_ON As String = "EMMI: OUT switch on: OK."
    Public Const USR_MSG_EMMI_SWITCH_ON_SKIP As String = "OUT switch on: skipped"
    Public Const USR_MSG_EMMI_SWITCH_ON_FAILED As String = "EMMI: OUT switch on: failed"
    Public Const USR_MSG_EMMI_SWITCH_OFF As String = "EMMI: OUT switch off: OK."
    Public Const USR_MSG_EMMI_SWITCH_OFF_FAILED As String = "EMMI: OUT switch off: failed"
    Public Const USR_MSG_EMMI_RESET As String = "EMMI: OUT reset: OK."
    Public Const USR_MSG_EMMI_RESET_SKIP As String = "OUT reset: skipped"
    Public Const USR_MSG_EMMI_RESET_FAILED As String = "EMMI: OUT reset: failed"
    Public Const USR_MSG_EMMI_TESTMODE As String = "EMMI: OUT set under test mode: OK." & vbCrLf
    Public Const USR_MSG_EMMI_TESTMODE_FAILED As String = "EMMI: OUT set under testmode: failed"
    Public Const USR_MSG_EMMI_DIRECT_TX As String = "EMMI: OUT: Activating of direct TX mode: OK."
    Public Const USR_MSG_EMMI_DIRECT_RX As String = "EMMI: OUT: Activating of direct RX mode: OK."
    Public Const USR_MSG_EMMI_TEST_PREPARE As String = "EMMI: OUT: Preparation for testing: OK." & vbCrLf
    Public Const USR_MSG_EMMI_OUT_LE_TEST_END As String = "EMMI: OUT: Ending of test: OK." & vbCrLf

    ''' <summary>
    ''' These are the 'PS:' texts for the power supply; ERR_MSG_NO_INIT_PS has no tag.
    ''' </summary>
    Public Const ERR_MSG_NO_INIT_PS As String = "ERROR: Initialization of Power Supply: Failed"
    Public Const USR_MSG_PS_SWITCH_ON As String = "PS: OUT power supply is switched: On"
    Public Const USR_MSG_PS_SWITCH_OFF As String = "PS: OUT power supply is switched: Off"
    Public Const USR_MSG_PS_SWITCH_SKIPPED As String = "PS: OUT power supply is switched: skipped"
    Public Const USR_MSG_PS_VOLTAGE As String = "PS: OUT voltage is set to: "
    Public Const USR_MSG_PS_CURRENT As String = "PS: OUT max. current is set to: "
    ''' <summary>
    ''' ERR_MSG_PS_VOLTAGE is worded as a WARNING despite its ERR_ name. It and
    ''' ERR_MSG_PS_VOLTAGE_TO_HIGH both end in ': ' for a voltage value.
    ''' </summary>
    Public Const ERR_MSG_PS_VOLTAGE As String = "PS: WARNING: OUT voltage is forced to: "
    Public Const ERR_MSG_PS_VOLTAGE_TO_HIGH As String = "PS: ERROR: Desired OUT voltage level is greater than the user defined Test Solution maximum voltage level: "

    ''' <summary>
    ''' Interim verdicts are numbered 1 to 4, each with a FAIL text and a PASS text. The TRM01
    ''' details below define four checks and the TRM10 details two.
    ''' </summary>
    Public Const USR_MSG_INTERIM_1_FAIL As String = "Interim Verdict #1: FAIL"
    Public Const USR_MSG_INTERIM_2_FAIL As String = "Interim Verdict #2: FAIL"
    Public Const USR_MSG_INTERIM_3_FAIL As String = "Interim Verdict #3: FAIL"
    Public Const USR_MSG_INTERIM_4_FAIL As String = "Interim Verdict #4: FAIL"

    Public Const USR_MSG_INTERIM_1_PASS As String = "Interim Verdict #1: PASS"
    Public Const USR_MSG_INTERIM_2_PASS As String = "Interim Verdict #2: PASS"
    Public Const USR_MSG_INTERIM_3_PASS As String = "Interim Verdict #3: PASS"
    Public Const USR_MSG_INTERIM_4_PASS As String = "Interim Verdict #4: PASS"

    ''' <summary>
    ''' TRM10 compares average PSK power with average FSK power. Interim 1 fails when PSK is more
    ''' than 4 dB below FSK, and interim 2 fails when it is more than 1 dB above.
    ''' </summary>
    Public Const USR_MSG_TRM10_INTERIM_1_FAIL_DETAIL As String = "Average PSK Power is more than 4 dB below the average FSK power."
    Public Const USR_MSG_TRM10_INTERIM_1_PASS_DETAIL As String = "Average PSK Power is less than 4 dB below the average FSK power."
    Public Const USR_MSG_TRM10_INTERIM_2_FAIL_DETAIL As String = "Average PSK Power is greater than 1 dB above the average FSK power."
    Public Const USR_MSG_TRM10_INTERIM_2_PASS_DETAIL As String = "Average PSK Power is less than 1 dB above the average FSK power."
    ''' <summary>
    ''' The TRM01 details end with ': ' for the limit value. Checks 1 and 2 include antenna gain,
    ''' and checks 3 and 4 are the upper and lower limits on the average power.
    ''' </summary>
    Public Const USR_MSG_TRM01_INTERIM_1_FAIL_DETAIL As String = "Average Power(including Antenna Gain) of the Bluetooth Burst is higher than the overall limit: "
    Public Const USR_MSG_TRM01_INTERIM_1_PASS_DETAIL As String = "Average Power(including Antenna Gain) of the Bluetooth Burst is lower than the overall limit: "
    Public Const USR_MSG_TRM01_INTERIM_2_FAIL_DETAIL As String = "Maximum Power(including Antenna Gain) of the Bluetooth Burst is higher than the limit: "
    Public Const USR_MSG_TRM01_INTERIM_2_PASS_DETAIL As String = "Maximum Power(including Antenna Gain) of the Bluetooth Burst is lower than the limit: "
    Public Const USR_MSG_TRM01_INTERIM_3_FAIL_DETAIL As String = "Average Power of the Bluetooth Burst is higher than the upper limit: "
    Public Const USR_MSG_TRM01_INTERIM_3_PASS_DETAIL As String = "Average Power of the Bluetooth Burst is lower than the upper limit: "
    Public Const USR_MSG_TRM01_INTERIM_4_FAIL_DETAIL As String = "Average Power of the Bluetooth Burst is lower than the lower limit: "
    Public Const USR_MSG_TRM01_INTERIM_4_PASS_DETAIL As String = "Average Power of the Bluetooth Burst is higher than the lower limit: "

    Public Const USR_MSG_ANALYZE_MEASUREMENTS As String = "Analysis of measurements: "
    Public Const USR_MSG_INBAND_EMISSIONS_DETAIL_1 As String = "Number of band(s) of 1 MHz width with higher power than the limit defined by its frequency: "
    Public Const USR_MSG_INBAND_EMISSIONS_DETAIL_2 As String = "Number of band(s) of 1 MHz width with higher power than the absolute limit: "
    Public Const USR_MSG_INBAND_EMISSIONS_DETAIL_3 As String = "Allowed by Test Specification: "
    ''' <summary>
    ''' The C/I and blocking details share one three-line form: interferer frequencies with too high
    ''' a PER, relaxed ones with too high a PER, and the allowed count.
    ''' </summary>
    Public Const USR_MSG_C_OVER_I_DETAIL_1 As String = "Number of interference frequencies with too high a PER: "
    Public Const USR_MSG_C_OVER_I_DETAIL_2 As String = "Number of interference frequencies with relaxed C/I ratio but with too high a PER: "
    Public Const USR_MSG_C_OVER_I_DETAIL_3 As String = "Allowed by Test Specification: "
    Public Const USR_MSG_BLOCKER_DETAIL_1 As String = "Number of interference frequencies with too high a PER: "
    Public Const USR_MSG_BLOCKER_DETAIL_2 As String = "Number of interference frequencies with relaxed blocker power but with too high a PER: "
    Public Const USR_MSG_BLOCKER_DETAIL_3 As String = "Allowed by Test Specification: "
    ''' <summary>
    ''' The guard-time detail uses two lines: packets outside the allowed guard time, then the
    ''' allowed count.
    ''' </summary>
    Public Const USR_MSG_GUARDTIME_DETAIL_1 As String = "Packets with too short/long guard time: "
    Public Const USR_MSG_GUARDTIME_DETAIL_2 As String = "Allowed by Test Specification: "

    ''' <summary>
    ''' The TRM14 table legend defines the keys M1 to M5; by its text, M4 is required only for power
    ''' class 1 devices.
    ''' </summary>
    Public Const USR_MSG_TRM14_TABLE_LEGEND As String = "Table legend:"
    Public Const USR_MSG_TRM14_TABLE_LEGEND_M1 As String = "M1 - Power step size measurement of the same modulation"
    Public Const USR_MSG_TRM14_TABLE_LEGEND_M2 As String = "M2 - Power difference measurement between the EDR and BR modulations within the same power step"
    Public Const USR_MSG_TRM14_TABLE_LEGEND_M3 As String = "M3 - Power difference measurement between the EDR modulations within the same power step"
    Public Const USR_MSG_TRM14_TABLE_LEGEND_M4 As String = "M4 - Min power measurement (only for power class 1 devices required)"
    Public Const USR_MSG_TRM14_TABLE_LEGEND_M5 As String = "M5 - Max Power difference measurement between first and last measurement of the same modulation"
    ''' <summary>
    ''' These texts give the power-step count for each of the three modulations. By
    ''' USR_MSG_TRM14_POWER_STEP_LPC_RESULT, legacy power control requires the three counts to be
    ''' equal.
    ''' </summary>
    Public Const USR_MSG_TRM14_GFSK_POWER_STEPS As String = "Number of power steps during GFSK modulation: "
    Public Const USR_MSG_TRM14_Pi4DQPSK_POWER_STEPS As String = "Number of power steps during Pi/4 DQPSK modulation: "
    Public Const USR_MSG_TRM14_8DPSK_POWER_STEPS As String = "Number of power steps during 8DPSK modulation: "
    Public Const USR_MSG_TRM14_POWER_STEP_LPC_RESULT As String = "While using legacy power control all modulations have to have the same number of power steps: "

    Public Const USR_MSG_TEST_PROCEDURE_COMPLETED As String = "Test Procedure Completed: "
    ''' <summary>
    ''' This is the prompt shown by PressKeyToContinue.
    ''' </summary>
    Public Const USR_MSG_CLICK_OK As String = "Click OK to continue."

    Public Const USR_MSGBOX_RECORD_REFERENCE As String = "Reference file will be recorded"

    ' Warning Messages
    Public Const WARNING_NOT_DISPLAYED As String = "IMPORTANT: WARNING messages will be not displayed."
    ''' <summary>
    ''' The warning ends with 'from ' so the source of the RFC data can be appended.
    ''' </summary>
    Public Const WARNING_WRONG_RFC As String = "WARNING: error found in rfc data from "
    ''' <summary>
    ''' Each 'different for certification' warning flags one setting whose chosen value departs from
    ''' the certification value.
    ''' </summary>
    Public Const WARNING_TX_RX As String = "WARNING: TX freq or RX freq are different for certification."
    Public Const WARNING_PAYLOAD_PATTERN As String = "WARNING: The payload pattern is different for certification."
    Public Const WARNING_PSK_RANGE As String = "WARNING: The range for the PSK average power measurement is different for certification."
    Public Const WARNING_POWER_RANGE As String = "WARNING: The range for the average power measurement is different for certification."
    Public Const WARNING_FREQ_RANGE As String = "WARNING: The frequency range for the measurement is different for certification."
    Public Const WARNING_INTERFERER_FREQ_RANGE As String = "WARNING: The frequency range for the interferers is different for certification."
    Public Const WARNING_INTERFERER_FREQ_RANGE_DEFAULT As String = "WARNING: Misleading interferer frequency input; values will be set to default."
    Public Const WARNING_BLOCKING_RANGE As String = "WARNING: Blocking frequency range is different for certification."
    Public Const WARNING_NO_PACKETS As String = "WARNING: The number of packets is different for certification."
    Public Const WARNING_NO_BITS As String = "WARNING: The number of bits is different for certification."
    Public Const WARNING_NO_ITERATIONS As String = "WARNING: The number of iterations is different for certification."
    Public Const WARNING_INTEROD_INDEX As String = "WARNING: The intermodulation index n is different for certification."
    Public Const WARNING_PER_LIMIT As String = "WARNING: The PER limit is different for certification."
    Public Const WARNING_TX_POW_LEVEL As String = "WARNING: OUT TX power level is different for certification."
    Public Const WARNING_RX_POW_LEVEL As String = "WARNING: OUT RX power level is different for certification."
    Public Const WARNING_WHITEN_MODE As String = "WARNING: Whitening mode is different for certification."
    Public Const WARNING_HOPPING_MODE As String = "WARNING: Hopping mode is different for certification."
    Public Const WARNING_OUT_POWER_CONTROL_MODE As String = "WARNING: OUT power control mode is different for certification."
    Public Const WARNING_OUT_POW_LEVEL As String = "WARNING: OUT power is different for certification."
    Public Const WARNING_PACKET_TYPE As String = "WARNING: Packettype is different for certification."
    Public Const WARNING_TEST_MODE As String = "WARNING: Test mode is different for certification."
    Public Const WARNING_BT_TRANS_POWER As String = "WARNING: BT transmit power is different for certification."
    Public Const WARNING_BER_LIMIT As String = "WARNING: BER limit is different for certification."
    ''' <summary>
    ''' The wording assumes a cable shows loss, so a measured gain above zero points to the cabling.
    ''' </summary>
    Public Const WARNING_POSITIVE_VALUE As String = "WARNING: Cable gain was measured. Please check cabling!"
    Public Const WARNING_TOLERANCE_EXCEEDED As String = "WARNING: The difference between the new measured value and the previous value is out of tolerance."
    ''' <summary>
    ''' The warning ends with 'Validated Version: ' so the validated version text can follow.
    ''' </summary>
    Public Const WARNING_WRONG_BT_FW_VERSION As String = "WARNING: Current Bluetooth Tester firmware version is not a validated version. Validated Version: "
    Public Const WARNING_SD_NOT_PAGE_BOUNDARY_1 As String = "WARNING: Data written to user memory after encryption mode change was not on a page boundary."
    Public Const WARNING_SD_NOT_PAGE_BOUNDARY_2 As String = "WARNING: Encrypted data written to user memory was not on a page boundary."
    Public Const WARNING_REPORT_NOT_SAVED As String = "WARNING: Report is not saved automatically."

    ''' <summary>
    ''' In simulation mode the unmodulated-part length is skipped; a real measurement reports that
    ''' length with USR_MSG_SA_UNMO_PART.
    ''' </summary>
    Public Const WARNING_UNMOPART_SKIPP As String = "WARNING: Calculation of unmodulated part length will be skipped in Simulation Mode."
    Public Const WARNING_IQ_PACKET_TYPE As String = "WARNING: Packet type of demodulated burst does not match packet type set by tester before."
    Public Const WARNING_BT_DELAYEDLOOPBACK As String = "WARNING: BT: Setting delayed loopback: failed"
    ''' <summary>
    ''' The wording fits a False result from fnSetRFAttenuation, which means the attenuation was
    ''' raised above the computed value to keep headroom over the peak.
    ''' </summary>
    Public Const WARNING_SA_RFATTENUATION As String = "WARNING: SA: Internal RF attenuation could not be set to optimal value; this could degrade the signal measurement."

    ' PTS
    Public Const WARNING_OUT_PAYLOADLENGTH_MIN As String = "WARNING: OUT: Selected payload length (<VALUE> octets) is outside the minimum length allowed for the selected packet type (37 up to 255 octets); Please update the corresponding IXIT value (<PARAMETER>) accordingly."
    ''' <summary>
    ''' The payload-length warnings contain &lt;VALUE&gt; and &lt;PARAMETER&gt; placeholders for the
    ''' chosen length and the setting name. The range is written into the text; here 37 to 255
    ''' matches gC_MinPayloadLength_LE_Byte and gC_MaxPayloadLength_LE_Byte, so the text has to
    ''' change along with those constants.
    ''' </summary>
    Public Const WARNING_OUT_PAYLOADLENGTH_MAX As String = "WARNING: OUT: Selected payload length (<VALUE> octets) exceeds the maximum length allowed for the selected packet type (37 up to 255 octets); Please update the corresponding IXIT value (<PARAMETER>) accordingly."
    ''' <summary>
    ''' The 2M forms give 31 to 255, the values of gC_MinPayloadLength_LE_2M_Byte and
    ''' gC_MaxPayloadLength_LE_2M_Byte.
    ''' </summary>
    Public Const WARNING_OUT_PAYLOADLENGTH_MIN_2M As String = "WARNING: OUT: Selected payload length (<VALUE> octets) is outside the maximum length allowed for the selected packet type (31 up to 255 octets); Please update the corresponding IXIT value (<PARAMETER>) accordingly."
    Public Const WARNING_OUT_PAYLOADLENGTH_MAX_2M As String = "WARNING: OUT: Selected payload length (<VALUE> octets) exceeds the maximum length allowed for the selected packet type (31 up to 255 octets); Please update the corresponding IXIT value (<PARAMETER>) accordingly."


    ''' <summary>
    ''' These two warnings start with a space and say 'from Certification' rather than 'for
    ''' certification'.
    ''' </summary>
    Public Const WARNING_POWER_DENSITY As String = " WARNING: Power density limit is different from Certification."
    Public Const WARNING_SWEEP_COUNT As String = " WARNING: Number of sweeps is different from Certification."

    ' FW Version
    Public Const WARNING_OUT_DIRCT_MODE_NOT_VERYFIED As String = " WARNING: OUT direct mode status could not be verified."


    ' Add new line to Log 
    Public Const USR_MSG_ADD_LINE_LOG_FILE As String = "_________________________________________________________________________________________"

#End Region

#Region " Related BIST CAL & RFC "


    Public Const USR_MSG_NOT_AVAILABLE As String = "NOT AVAILABLE."


    ''' <summary>
    ''' The self-test and calibration texts pair a 'Starting ...' line with a '... of instrument: '
    ''' line, followed by a result such as USR_MSG_PASSED.
    ''' </summary>
    Public Const USR_MSG_STARTING_SELF_TEST As String = "Starting Self Test of instrument: "
    Public Const USR_MSG_SELF_TEST_RESULT As String = "Self test of instrument: "
    Public Const USR_MSG_STARTING_INTERNAL_CALIBRATION As String = "Starting Internal Calibration of instrument: "
    Public Const USR_MSG_INTERNAL_CALIBRATION_RESULT As String = "Internal Calibration of instrument: "
    ''' <summary>
    ''' PASS., FAIL. and INCONCLUSIVE. match three of the Verdict names, each with a trailing full
    ''' stop.
    ''' </summary>
    Public Const USR_MSG_PASSED As String = "PASS."
    Public Const USR_MSG_FAILED As String = "FAIL."
    Public Const USR_MSG_INCONCLUSIVE As String = "INCONCLUSIVE."


    Public Const USR_MSG_RFC_OK As String = "Validation of path compensation data: OK."
    ''' <summary>
    ''' INSIDE, OUTSIDE and NONE have no punctuation, unlike the verdict texts above.
    ''' </summary>
    Public Const USR_MSG_INSIDE As String = "INSIDE"
    Public Const USR_MSG_OUTSIDE As String = "OUTSIDE"
    Public Const USR_MSG_NONE As String = "NONE"
    Public Const USER_MSG_TC_STOPPED As String = "Test Case stopped by user."

    ' CBT measurement message
    Public Const USR_MSG_CBT_QUERY_STATUS As String = "Waiting to complete measurement."
    ''' <summary>
    ''' Two CBT wait texts: one for while the measurement is pending, and one for when no value
    ''' arrived.
    ''' </summary>
    Public Const USR_MSG_CBT_WAIT_EXCEEDED As String = "Could not receive Measurement Value from CBT"
    Public Const USR_MSG__SC_NOTWORKING As String = " is NOT working correctly with current equipment."
    Public Const USR_MSG__SC_WORKING As String = " is working correctly with current equipment."
    Public Const SIGN_STAT As String = "Signalling status read."
    ''' <summary>
    ''' CONN_CREATED starts with a carriage return alone rather than vbCrLf.
    ''' </summary>
    Public Const CONN_CREATED As String = vbCr & "CBT connection started"

#End Region

#End Region

    ''' <summary>
    ''' FreqMessage and TestFrequencies each hold three names, for TestFrequency Low, Middle and
    ''' High; Low_Plus_Three and High_Minus_Three have no text entry.
    ''' </summary>
    Public Shared FreqMessage As String() = {"Low", "Middle", "High"}
    ''' <summary>
    ''' Channels follow the TestFrequency order: Low 0, Middle 39, High 78, Low_Plus_Three 3 and
    ''' High_Minus_Three 75, the last two being three channels in from each end.
    ''' </summary>
    Public Shared TestFrequencyChannels As Double() = {0, 39, 78, 3, 75}

    ''' <summary>
    ''' There are six reference-frequency choices. The REFERENCE_FREQUENCY_MODE_* fields in the
    ''' declarations file hold the mode strings per instrument, and fnSetRFAttenuation passes the SA
    ''' one to RefFrequency.
    ''' </summary>
    Public Shared RefFreqModes As String() = {"All_Internal", "All_External", "BT_Tester", "Analyzer", "Generator_Low", "Generator_High"}
    ''' <summary>
    ''' PayloadPattern repeats Payloads from the top of this file and adds PRBS15 as a sixth entry,
    ''' so positions 0 to 4 mean the same in both. These arrays are Shared and writable, so a change
    ''' to an element is seen by every user of the class.
    ''' </summary>
    Public Shared PayloadPattern As String() = {"PRBS9", "All 0", "All 1", "10101010", "11110000", "PRBS15"} ' Definition of available packet patterns: PRBS9=Pseudo Random Bit Sequence 9 polynom; All 0=Payload is filled up with "0000"; All 1=Payload is filled up with "1111";10101010=Payload is filled up with "10101010"; 11110000=Payload is filled up with "11110000"; PRBS15=Pseudo Random Bit Sequence 15 polynom (Default PRBS9);
    ''' <summary>
    ''' Index 0 means hopping off and index 1 means on.
    ''' </summary>
    Public Shared HoppingCollection As String() = {"Hopping Off", "Hopping On"}
    ''' <summary>
    ''' The order matches PowerLevel: Max_Power 0, Min_Power 1.
    ''' </summary>
    Public Shared PowerLevels As String() = {"Maximum Power", "Minimum Power"}

    ''' <summary>
    ''' The order matches LoopbackMode: Loopback, TxMode, Direct_TX_Mode, Direct_RX_Mode.
    ''' </summary>
    Public Shared LoopbackModes As String() = {"Loopback", "TX mode", "Direct_TX_mode", "Direct_RX_mode"}
    Public Shared TestFrequencies As String() = {"Low", "Middle", "High"}
    ''' <summary>
    ''' The order matches TestType: Transmitter 0, Receiver 1.
    ''' </summary>
    Public Shared TestTypes As String() = {"Transmitter", "Receiver"}
    ''' <summary>
    ''' The order matches WhiteningMode: _Off 0, _On 1.
    ''' </summary>
    Public Shared WhiteningModes As String() = {"OFF", "ON"}
    ''' <summary>
    ''' The two entries stand for the two NonEDRWarningOption values, with 'True' at index 0 and
    ''' 'False' at index 1.
    ''' </summary>
    Public Shared NonEDRWarningModes As String() = {"True", "False"}
    ''' <summary>
    ''' The ten names follow PacketType order from TWO_DH1 to LE_Test. LE_2Mbps, LE_LR, NULL and
    ''' UNM0 have no display text, so indexing by their values would run past the end of the array.
    ''' </summary>
    Public Shared PacketTypes As String() = {"2-DH1", "2-DH3", "2-DH5", "3-DH1", "3-DH3", "3-DH5", "DH1", "DH3", "DH5", "LE-Test"}


End Class
