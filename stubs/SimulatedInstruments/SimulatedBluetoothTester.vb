' Stands in for a Bluetooth tester driver (IBluetoothTester). Only its RF generator is simulated:
' it sends bursts (packets) at the set frequency (MHz) and level (dBm, raised by the transmit
' compensation), which the analyzer and the power meter receive (see SimulatedRF). It never sets
' up a test mode connection with a device.

Public Class SimulatedBluetoothTester
    Inherits SimulatedInstrumentBase
    Implements IBluetoothTester

    Public Event TestModeConnectionEstablished() Implements IBluetoothTester.TestModeConnectionEstablished
    Public Event TestModeConnectionClosed() Implements IBluetoothTester.TestModeConnectionClosed
    Public Event ErrorOccurred(ByVal ErrorString As String) Implements IBluetoothTester.ErrorOccurred
    Public Event CommandDone(ByVal InfoString As String) Implements IBluetoothTester.CommandDone

    Private ReadOnly mSource As New RFSource With {.Bursted = True}
    Private mTxLevel As Double
    Private mTxCompensation As Double

    Protected Overrides ReadOnly Property Kind As String
        Get
            Return "Bluetooth Tester"
        End Get
    End Property

    Public Overrides Function Initialize() As Boolean Implements IBluetoothTester.Initialize
        If Not Sources.Contains(mSource) Then Sources.Add(mSource)
        Return MyBase.Initialize()
    End Function

    ''' <summary>
    ''' Switches the generator off.
    ''' </summary>
    Public Overrides Function Reset() As Boolean Implements IBluetoothTester.Reset
        mSource.IsOn = False
        Return True
    End Function

    Public Overrides Function Close() As Boolean Implements IBluetoothTester.Close
        Sources.Remove(mSource)
        Return MyBase.Close()
    End Function

    Public Overrides Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String) Implements IBluetoothTester.Configuration
        MyBase.Configuration(RFPortType, IOType, InstrumentConfiguration)
    End Sub

    Public Overrides ReadOnly Property Simulated As Boolean Implements IBluetoothTester.Simulated
        Get
            Return MyBase.Simulated
        End Get
    End Property

    ''' <summary>
    ''' No test mode connection is ever set up.
    ''' </summary>
    Public Function CheckConnectStatus() As Boolean Implements IBluetoothTester.CheckConnectStatus
        Return False
    End Function

    ''' <summary>
    ''' Waits t ms.
    ''' </summary>
    Public Sub TestCaseDelay(ByVal t As Integer) Implements IBluetoothTester.TestCaseDelay
        Threading.Thread.Sleep(t)
    End Sub

    Public Function RFGen_TxLevel(ByVal tx_power_level As Double) As Boolean Implements IBluetoothTester.RFGen_TxLevel
        mTxLevel = tx_power_level
        mSource.LevelDbm = mTxLevel + mTxCompensation
        Return True
    End Function

    ''' <summary>
    ''' The generator sends TXLoss dB more than its set level, to make up for the loss on the way
    ''' out; RXLoss concerns the tester's receiver, which is not simulated.
    ''' </summary>
    Public Function RFGen_SetRFCompensation(ByVal RXLoss As Double, ByVal TXLoss As Double) As Boolean Implements IBluetoothTester.RFGen_SetRFCompensation
        mTxCompensation = TXLoss
        mSource.LevelDbm = mTxLevel + mTxCompensation
        Return True
    End Function

    ''' <summary>
    ''' In MHz.
    ''' </summary>
    Public Function RFGen_SetFrequency(ByVal Frequency As Integer) As Boolean Implements IBluetoothTester.RFGen_SetFrequency
        mSource.FrequencyMHz = Frequency
        Return True
    End Function

    Public Function RFGen_RFon(ByVal Status As Boolean) As Boolean Implements IBluetoothTester.RFGen_RFon
        mSource.IsOn = Status
        Return True
    End Function

    ''' <summary>
    ''' Packet type, master address, payload and frequency reference leave the simulated level,
    ''' frequency and bursts as they are.
    ''' </summary>
    Public Function RFGen_SetPacketType(ByVal PacketType As bt_edr_base.PacketType) As Boolean Implements IBluetoothTester.RFGen_SetPacketType
        Return True
    End Function

    Public Function RFGen_SetMasterBDAddress() As Boolean Implements IBluetoothTester.RFGen_SetMasterBDAddress
        Return True
    End Function

    Private Function RFGen_Setting(ByVal setting As String) As Boolean Implements IBluetoothTester.RFGen_SetPayload, IBluetoothTester.RFGen_SetRefFrequ
        Return True
    End Function

    Private Function NotSupported_Boolean() As Boolean Implements IBluetoothTester.Configure, IBluetoothTester.GetSignallingStatus, IBluetoothTester.PauseBT, IBluetoothTester.ResumeBT, IBluetoothTester.ConfSysNwk, IBluetoothTester.fnSetDelayedLoopback, IBluetoothTester.PageConnect, IBluetoothTester.Inquiry, IBluetoothTester.ResolutionBandwidth, IBluetoothTester.fnRelativePowerMeasurementRestart, IBluetoothTester.fnRelativePowerMeasurementStatus, IBluetoothTester.fnPhaseDifferenceMeasurementRestart, IBluetoothTester.fnPhaseDifferenceMeasurementStatus, IBluetoothTester.PowerUp, IBluetoothTester.PowerDown, IBluetoothTester.ClassicDeviceConnected, IBluetoothTester.PowerMax, IBluetoothTester.PowerMin, IBluetoothTester.fnGetPowerReferenceLevel, IBluetoothTester.Disconnect, IBluetoothTester.endTestModeConnection, IBluetoothTester.ENCCBTStatus, IBluetoothTester.ENCStartMeas, IBluetoothTester.BERRepetition, IBluetoothTester.BERTestnum, IBluetoothTester.BERStartMeas, IBluetoothTester.BERLimitCheck, IBluetoothTester.BERStopMeas, IBluetoothTester.BERCBTStatus, IBluetoothTester.ModCBTStat, IBluetoothTester.ModStartMeas, IBluetoothTester.fn_LE_StartModMeasurement, IBluetoothTester.fn_LE_IsModMesurementReady, IBluetoothTester.fn_LE_LR_SetLECoded, IBluetoothTester.fn_LE_PerStartMeasurement, IBluetoothTester.fn_LE_PerStopMeasurement, IBluetoothTester.fn_LE_PerStatus, IBluetoothTester.fnStartBerMeasurement
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_String() As String Implements IBluetoothTester.fnRelativePowerMeasurementResults, IBluetoothTester.fnPhaseDifferenceMeasurementResults, IBluetoothTester.AttemptConnectWIthCurrentSettings, IBluetoothTester.ENCCBTResult, IBluetoothTester.BaseVersion, IBluetoothTester.SupplementalVersion, IBluetoothTester.BERGetResults, IBluetoothTester.ModGetResults, IBluetoothTester.getMessage, IBluetoothTester.fn_LE_GetModMeasurementThresholdResult, IBluetoothTester.fn_LE_PerStatus_String, IBluetoothTester.fn_queryErrors, IBluetoothTester.fnGetBerResult
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_StringBoolean(ByVal a As String) As Boolean Implements IBluetoothTester.GeneralConf, IBluetoothTester.ConfMaster, IBluetoothTester.ENCPackStat, IBluetoothTester.ConfSysNwk, IBluetoothTester.SetDUTFrequencyTXT, IBluetoothTester.RefFrequency, IBluetoothTester.BERPackStat, IBluetoothTester.BERConfLimits, IBluetoothTester.SetModFreq, IBluetoothTester.fnStartModMeasurement, IBluetoothTester.fnIsModMesurementReady, IBluetoothTester.fnWriteGPIP, IBluetoothTester.RFGen_SetMasterBDAddress
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_DoubleBoolean(ByVal a As Double) As Boolean Implements IBluetoothTester.BERConfMaster, IBluetoothTester.BERTxLevel, IBluetoothTester.fn_LE_SetTXPower, IBluetoothTester.fnSetRFCompensation, IBluetoothTester.fnModMeasurementThresholdLimit, IBluetoothTester.fnSetTxPowerLevel
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_BooleanBoolean(ByVal a As Boolean) As Boolean Implements IBluetoothTester.fnSetDelayedLoopback, IBluetoothTester.PwrCtrlDUTFlag, IBluetoothTester.fn_LE_SetWhitening, IBluetoothTester.fn_LE_PerDirtyTransmitter, IBluetoothTester.fnSetSingleBerMeasurment, IBluetoothTester.fnSetBerDelayOnOff, IBluetoothTester.fnSetBerDTXToSpecTable, IBluetoothTester.fnCheckPowerMaxOrMin
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_IntegerBoolean(ByVal a As Integer) As Boolean Implements IBluetoothTester.PowerUp, IBluetoothTester.PowerDown, IBluetoothTester.PowerMax, IBluetoothTester.PowerMin, IBluetoothTester.fnGetPowerReferenceLevel, IBluetoothTester.SetReferenceLevel, IBluetoothTester.fn_LE_SetModulationCharacteristics_Measurement, IBluetoothTester.fn_LE_SetTXFrequency, IBluetoothTester.fnIsBerStatusReady
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_IntegerIntegerBoolean(ByVal a As Integer, ByVal b As Integer) As Boolean Implements IBluetoothTester.ConfModMeas, IBluetoothTester.fnConfModMeasurement, IBluetoothTester.fnSetBerNumberPacket
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_StringStringBoolean(ByVal a As String, ByVal b As String) As Boolean Implements IBluetoothTester.SetDUTFrequencyLBT, IBluetoothTester.fnSetModFreq
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_BooleanBooleanBoolean(ByVal a As Boolean, ByVal b As Boolean) As Boolean Implements IBluetoothTester.fn_LE_PerDirtyTransmitter, IBluetoothTester.fnSetBerPerLimitChecks
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Whitening(ByVal a As bt_edr_base.WhiteningMode) As Boolean Implements IBluetoothTester.Whitening, IBluetoothTester.BERConfTestMode, IBluetoothTester.BERConfTestModewithDTX
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PacketTypeBoolean(ByVal a As bt_edr_base.PacketType) As Boolean Implements IBluetoothTester.fnBERSetPacketType
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PacketTypeString(ByVal a As bt_edr_base.PacketType) As String Implements IBluetoothTester.fn_LE_GetModMeasurementResult, IBluetoothTester.fn_LE_GetModMeasurementResult_LELR
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PacketTypeIntegerBoolean(ByVal a As bt_edr_base.PacketType, ByVal b As Integer) As Boolean Implements IBluetoothTester.fn_LE_PerNoOfPackets, IBluetoothTester.fnSetAnalyzerSettings
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PacketTypeIntegerIntegerBoolean(ByVal a As bt_edr_base.PacketType, ByVal b As Integer, ByVal c As Integer) As Boolean Implements IBluetoothTester.fnPhaseDifferenceMeasurementStart, IBluetoothTester.fnSetAnalyzerSettings
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PacketTypeDoubleBoolean(ByVal a As bt_edr_base.PacketType, ByVal b As Double) As Boolean Implements IBluetoothTester.fn_LE_ModMeasurementThresholdLimit, IBluetoothTester.fnSetRFCompensation
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PacketTypeBooleanBoolean(ByVal a As bt_edr_base.PacketType, ByVal b As Boolean) As Boolean Implements IBluetoothTester.fn_LE_SetStableModulationIndex, IBluetoothTester.fn_LE_PerCorruptedCRC
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PacketTypeLoopbackBoolean(ByVal a As bt_edr_base.PacketType, ByVal b As bt_edr_base.LoopbackMode) As Boolean Implements IBluetoothTester.fn_LE_SetPacketType, IBluetoothTester.fnSetPacketTypeAndLoopBack
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PacketTypeByRefLoopbackBoolean(ByVal a As bt_edr_base.PacketType, ByRef b As bt_edr_base.LoopbackMode) As Boolean Implements IBluetoothTester.fnSetPacketType, IBluetoothTester.ModPacketType
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PacketTypePayloadBoolean(ByVal a As bt_edr_base.PacketType, ByVal b As Payload) As Boolean Implements IBluetoothTester.fn_LE_SetPayload, IBluetoothTester.fnSetPayLoadBitPattern
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_StandardConnection(ByVal OutParameter As edr_out_parameters, ByVal rfpcData As cRFPath_Compensation_Controller, ByVal SU_BT_OUT_directPass As Boolean, ByVal BT_DefaultPower As Integer) As Boolean Implements IBluetoothTester.fnBR_EDR_StandardConnection
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_StandardConnection(ByVal OutParameter As edr_out_parameters, ByVal rfpcData As cRFPath_Compensation_Controller, ByVal SU_BT_OUT_directPass As Boolean, ByVal BT_DefaultPower As Integer, ByVal bUseEPC As Boolean, ByVal skipAllPathComp As Boolean) As Boolean Implements IBluetoothTester.fnBR_EDR_StandardConnection
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_InsertLoss(ByVal m_rfpcData As cRFPath_Compensation_Controller, ByVal dTXFr As Double, ByVal dRXFr As Double, ByVal setup As String, ByVal aRXRef As Double()) As Boolean Implements IBluetoothTester.InsertLoss
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_InsertLoss(ByVal m_rfpcData As cRFPath_Compensation_Controller, ByVal dTXFr As Double, ByVal dRXFr As Double, ByVal setup As String, ByVal aRXRef As Double(), ByVal AdditionalLoss As Double, ByVal TestCase As String) As Boolean Implements IBluetoothTester.InsertLoss
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_MasterSlaveBdaddr(ByVal master As Byte(), ByVal slave As Byte()) As Boolean Implements IBluetoothTester.MasterSlaveBdaddr
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_OutputPowerRepetionAndCount(ByVal Repetion As Boolean, ByVal measurementFreq As Integer, ByVal Count As Integer) As Boolean Implements IBluetoothTester.OutputPowerRepetionAndCount
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_ResolutionBandwidth(ByVal frequency As Double, ByVal BTfilter As String) As Boolean Implements IBluetoothTester.ResolutionBandwidth
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_OutputPowerMeasurement(ByRef outputPower As String()) As Boolean Implements IBluetoothTester.OutputPowerMeasurement
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_BooleanInteger(ByVal Repetion As Boolean, ByVal Count As Integer) As Boolean Implements IBluetoothTester.fnRelativePowerMeasurementStart
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PowerDown(ByVal pathLoss As Double, ByVal counter As Integer) As Boolean Implements IBluetoothTester.PowerDown
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PowerMax(ByVal bUseEPC As Boolean, ByVal eOUTparameters As edr_out_parameters) As Boolean Implements IBluetoothTester.PowerMax
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_PowerMax(ByVal bUseEPC As Boolean, ByVal eOUTparameters As edr_out_parameters, ByVal PowerRefLevelOffset As Integer) As Boolean Implements IBluetoothTester.PowerMax
        Throw New NotSupportedException()
    End Function

    Private Sub NotSupported_GetPowerReferenceLevel(ByVal ePacketType As bt_edr_base.PacketType) Implements IBluetoothTester.fnGetPowerReferenceLevel
        Throw New NotSupportedException()
    End Sub

    Private Sub NotSupported_GetPowerReferenceLevel(ByVal ePacketType As bt_edr_base.PacketType, ByVal PowerRefLevelOffset As Integer) Implements IBluetoothTester.fnGetPowerReferenceLevel
        Throw New NotSupportedException()
    End Sub

    Private Sub NotSupported_SetReferenceLevel_LE(ByVal PowerLevel As Integer) Implements IBluetoothTester.SetReferenceLevel_LE
        Throw New NotSupportedException()
    End Sub

    Private Function NotSupported_ConfTestMode(ByVal testmode As bt_edr_base.LoopbackMode, ByRef testmodetype As String) As Boolean Implements IBluetoothTester.ConfTestMode
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_ConfTestMode_hopping(ByVal testmode As bt_edr_base.LoopbackMode, ByRef testmodetype As String, ByRef hopping As Boolean) As Boolean Implements IBluetoothTester.ConfTestMode_hopping
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_setHopping(ByVal Status As Boolean, ByVal Loopback As bt_edr_base.LoopbackMode) As Boolean Implements IBluetoothTester.setHopping
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SetPacketType(ByVal ptype As bt_edr_base.PacketType, ByRef testmodetype As String) As Boolean Implements IBluetoothTester.SetPacketType
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_RefFrequency(ByVal Reference As String, ByVal Frequency As Integer) As Boolean Implements IBluetoothTester.RefFrequency
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_BERSetPacketType(ByVal ptype As bt_edr_base.PacketType, ByRef numPackets As String, ByVal m_testCaseName As String, ByRef Cycles As Integer) As Boolean Implements IBluetoothTester.BERSetPacketType
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_BERSetPacketType(ByVal ptype As bt_edr_base.PacketType, ByRef numPackets As String, ByVal m_testCaseName As String, ByRef Cycles As Integer, ByVal Repeat As Boolean) As Boolean Implements IBluetoothTester.BERSetPacketType
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_LE_PresettingsForTesting(ByVal iOUTPowerclassLE1 As Boolean, ByVal eTestmode As bt_edr_base.LoopbackMode, ByVal sReferenceClock As String) As Boolean Implements IBluetoothTester.fn_LE_PresettingsForTesting
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_LE_ModulationSignal(ByVal ePackettype As bt_edr_base.PacketType, ByVal iFrequency_MHz As Integer, ByVal ePayloadpattern As Payload) As Boolean Implements IBluetoothTester.fn_LE_SetModulationCharacteristics_Signal
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_LE_ModulationSignal(ByVal ePackettype As bt_edr_base.PacketType, ByVal iFrequency_MHz As Integer, ByVal ePayloadpattern As Payload, ByVal iPayloadLength_Byte As Integer) As Boolean Implements IBluetoothTester.fn_LE_SetModulationCharacteristics_Signal
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_LE_ModulationMeasurement(ByVal NumberOfPackets As Integer, ByVal iStartTime As Integer, ByVal iRange As Integer) As Boolean Implements IBluetoothTester.fn_LE_SetModulationCharacteristics_Measurement
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_LE_LR_SetLECoded(ByVal LEncoded As bt_edr_base.LECoded) As Boolean Implements IBluetoothTester.fn_LE_LR_SetLECoded
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_LE_SetPayload(ByVal ePackettype As bt_edr_base.PacketType, ByVal Pattern As Payload, ByVal iPayloadLength_Byte As Integer) As Boolean Implements IBluetoothTester.fn_LE_SetPayload
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_LE_PerCorruptedCRC(ByVal ePackettype As bt_edr_base.PacketType, ByVal Status As Boolean, ByVal dPercent As Double) As Boolean Implements IBluetoothTester.fn_LE_PerCorruptedCRC
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_LE_SetDirtyTransmitterParameter(ByVal iCarrierFrequencyOffset_kHz As Integer, ByVal dModulationIndex As Double, ByVal iSymbolTimingError_ppm As Integer, ByVal bPacketfrequencyDrift As Boolean) As Boolean Implements IBluetoothTester.fn_LE_SetDirtyTransmitterParameter
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_GetModMeasurementResult(ByVal pkType As String) As String Implements IBluetoothTester.fnGetModMeasurementResult
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_GetModMeasurementResult(ByVal pkType As String, ByVal withEXT As Boolean) As String Implements IBluetoothTester.fnGetModMeasurementResult
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_GetBerResult(ByVal delayTime As Integer) As String Implements IBluetoothTester.fnGetBerResult
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_GetBerResultString(ByRef strBerResult As Double) As Boolean Implements IBluetoothTester.fnGetBerResultString
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SetBerPerLimitChecks(ByVal checkBer As Boolean, ByVal checkPer As Boolean, ByVal delayTime As Integer) As Boolean Implements IBluetoothTester.fnSetBerPerLimitChecks
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_CheckandGetBerResult(ByRef resultStr As String, ByVal tout As Integer, ByVal delayTime As Integer) As Boolean Implements IBluetoothTester.fnCheckandGetBerResult
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_GetCurrentPower() As Single Implements IBluetoothTester.fnGetCurrentPower
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_GetCurrentPower(ByVal ePacketType As bt_edr_base.PacketType) As Single Implements IBluetoothTester.fnGetCurrentPower
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SetRxTxFreq(ByVal rx As Integer, ByVal tx As Integer, ByVal testMode As bt_edr_base.LoopbackMode) As Boolean Implements IBluetoothTester.fnSetRxTxFreq
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_GetPowerControlResponse(ByVal bEnhancedPowerControlSupported As Boolean, ByRef eGFSKModulation As bt_edr_base.PowerControlResponse) As Boolean Implements IBluetoothTester.fnGetPowerControlResponse
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_GetPowerControlResponse(ByVal bEnhancedPowerControlSupported As Boolean, ByRef eGFSKModulation As bt_edr_base.PowerControlResponse, ByRef ePi4DQPSKModulation As bt_edr_base.PowerControlResponse, ByRef e8DPSKModulation As bt_edr_base.PowerControlResponse) As Boolean Implements IBluetoothTester.fnGetPowerControlResponse
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_RFGen_SetFrequency(ByVal Frequency As Integer, ByVal Unit As String) As Boolean Implements IBluetoothTester.RFGen_SetFrequency
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_RFGen_SetPacketType(ByVal PacketType As bt_edr_base.PacketType, ByVal Length As String) As Boolean Implements IBluetoothTester.RFGen_SetPacketType
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_SelfTest() As SelfTestResult Implements IBluetoothTester.SelfTest
        Throw New NotSupportedException()
    End Function

    Private Function NotSupported_Calibrate() As CalibrationResult Implements IBluetoothTester.Calibrate
        Throw New NotSupportedException()
    End Function

    Private Property NotSupported_StringProperty As String Implements IBluetoothTester.m_bdAddrCbt
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property

    Private ReadOnly Property NotSupported_ShortName As String Implements IBluetoothTester.ShortName
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Private Property NotSupported_Delay As Integer Implements IBluetoothTester.TestModeDelay, IBluetoothTester.PowerControlDelay
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotSupportedException()
        End Set
    End Property

    Private ReadOnly Property NotSupported_Bluetooth5Compatible As Boolean Implements IBluetoothTester.Bluetooth5Compatible
        Get
            Throw New NotSupportedException()
        End Get
    End Property
End Class
