' Declares the full set of calls a Bluetooth tester driver offers, from lifecycle calls such as
' Initialize and Close to classic, LE and RF generator operations. Measurements are split into
' separate configure, start, status and result members, so a caller drives a test through a
' sequence of calls rather than a single one. Results mostly come back as Strings or through ByRef
' parameters, which leaves parsing to the caller. Many operations are overloaded, with longer
' forms adding offsets, loss values or flags to the shorter ones. The two test-mode events report
' connection changes without arguments, alongside the error and command-done events.
Imports _welreto.ute.InstrumentRFPortConfigurationTypes
Imports _welreto.ute.InstrumentIOConfigurationTypes

''' <summary>
''' Interface description for Bluetooth Tester drivers
''' </summary>
Public Interface IBluetoothTester

    ''' <summary>
    ''' TestModeConnectionEstablished and TestModeConnectionClosed carry no arguments, so a handler
    ''' learns only which transition happened and nothing else about it.
    ''' </summary>
    Event TestModeConnectionEstablished()
    Event TestModeConnectionClosed()
    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)

    Function Initialize() As Boolean
    Function Reset() As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean
    Function GetSignallingStatus() As Boolean
    Function PauseBT() As Boolean
    Function ResumeBT() As Boolean
    Overloads Function fnBR_EDR_StandardConnection(ByVal OutParameter As edr_out_parameters, ByVal rfpcData As cRFPath_Compensation_Controller, ByVal SU_BT_OUT_directPass As Boolean, ByVal BT_DefaultPower As Integer) As Boolean
    ''' <summary>
    ''' The second overload adds bUseEPC and skipAllPathComp; the shorter form gives a caller no way
    ''' to pass these two flags.
    ''' </summary>
    Overloads Function fnBR_EDR_StandardConnection(ByVal OutParameter As edr_out_parameters, ByVal rfpcData As cRFPath_Compensation_Controller, ByVal SU_BT_OUT_directPass As Boolean, ByVal BT_DefaultPower As Integer, ByVal bUseEPC As Boolean, ByVal skipAllPathComp As Boolean) As Boolean
    Function GeneralConf(ByVal Reference As String) As Boolean
    Overloads Function InsertLoss(ByVal m_rfpcData As cRFPath_Compensation_Controller, ByVal dTXFr As Double, ByVal dRXFr As Double, ByVal setup As String, ByVal aRXRef As Double()) As Boolean
    ''' <summary>
    ''' The longer overload adds AdditionalLoss and a TestCase name to the same five arguments.
    ''' aRXRef is passed ByVal, so the array reference cannot be replaced, although its elements can
    ''' still be changed.
    ''' </summary>
    Overloads Function InsertLoss(ByVal m_rfpcData As cRFPath_Compensation_Controller, ByVal dTXFr As Double, ByVal dRXFr As Double, ByVal setup As String, ByVal aRXRef As Double(), ByVal AdditionalLoss As Double, ByVal TestCase As String) As Boolean
    Function ConfMaster(ByVal tx_power_level As String) As Boolean
    Function ENCPackStat(ByVal packets As String) As Boolean
    Function BERConfMaster(ByVal initloss As Double) As Boolean
    ''' <summary>
    ''' master and slave are byte arrays passed ByVal, so an implementation can change their
    ''' elements but cannot hand back a different array.
    ''' </summary>
    Function MasterSlaveBdaddr(ByVal master As Byte(), ByVal slave As Byte()) As Boolean
    Overloads Function ConfSysNwk() As Boolean
    ''' <summary>
    ''' Which ConfSysNwk overload runs is chosen at compile time by the arguments: a call with no
    ''' argument binds to the first, and a call with a ConnectionPIN string binds to this one.
    ''' </summary>
    Overloads Function ConfSysNwk(ByVal ConnectionPIN As String) As Boolean
    Overloads Function fnSetDelayedLoopback() As Boolean
    Overloads Function fnSetDelayedLoopback(ByVal bStatus As Boolean) As Boolean
    Function PageConnect() As Boolean
    Function Inquiry() As Boolean
    Function OutputPowerRepetionAndCount(ByVal Repetion As Boolean, ByVal measurementFreq As Integer, ByVal Count As Integer) As Boolean
    Function PwrCtrlDUTFlag(ByVal Control As Boolean) As Boolean
    Overloads Function ResolutionBandwidth() As Boolean
    Overloads Function ResolutionBandwidth(ByVal frequency As Double, ByVal BTfilter As String) As Boolean
    ''' <summary>
    ''' outputPower is a ByRef String array, so an implementation can allocate a new array of any
    ''' length and return it through the caller's variable.
    ''' </summary>
    Function OutputPowerMeasurement(ByRef outputPower As String()) As Boolean
    ''' <summary>
    ''' The relative power group has Start, Restart, Status and Results members, and the phase
    ''' difference group below follows the same pattern; in both, Results returns a String for the
    ''' caller to parse.
    ''' </summary>
    Function fnRelativePowerMeasurementStart(ByVal Repetion As Boolean, ByVal Count As Integer) As Boolean
    Function fnRelativePowerMeasurementRestart() As Boolean
    Function fnRelativePowerMeasurementStatus() As Boolean
    Function fnRelativePowerMeasurementResults() As String
    Function fnPhaseDifferenceMeasurementStart(ByVal Packettype As bt_edr_base.PacketType, ByVal Frequency As Integer, ByVal Count As Integer) As Boolean
    Function fnPhaseDifferenceMeasurementRestart() As Boolean
    Function fnPhaseDifferenceMeasurementStatus() As Boolean
    Function fnPhaseDifferenceMeasurementResults() As String
    Overloads Function PowerUp() As Boolean
    Overloads Function PowerUp(ByVal PowerRefLevelOffset As Integer) As Boolean
    Overloads Function PowerDown() As Boolean
    Overloads Function PowerDown(ByVal PowerRefLevelOffset As Integer) As Boolean
    ''' <summary>
    ''' PowerDown has three overloads: no arguments, a single Integer offset, and a Double path loss
    ''' with an Integer counter. For example, PowerDown(3) binds to the offset form and
    ''' PowerDown(2.5, 3) binds to this one.
    ''' </summary>
    Overloads Function PowerDown(ByVal pathLoss As Double, ByVal counter As Integer) As Boolean
    Function ClassicDeviceConnected() As Boolean
    Overloads Function PowerMax() As Boolean
    Overloads Function PowerMax(ByVal PowerRefLevelOffset As Integer) As Boolean
    Overloads Function PowerMax(ByVal bUseEPC As Boolean, ByVal eOUTparameters As edr_out_parameters) As Boolean
    ''' <summary>
    ''' PowerMax has four overloads; this one combines the bUseEPC flag and edr_out_parameters with
    ''' a reference level offset, which the other forms take only separately or not at all.
    ''' </summary>
    Overloads Function PowerMax(ByVal bUseEPC As Boolean, ByVal eOUTparameters As edr_out_parameters, ByVal PowerRefLevelOffset As Integer) As Boolean
    Overloads Function PowerMin() As Boolean
    Overloads Function PowerMin(ByVal PowerRefLevelOffset As Integer) As Boolean
    ''' <summary>
    ''' fnGetPowerReferenceLevel has two Sub overloads that take a packet type and two Function
    ''' overloads that do not; only the Function forms return a Boolean to check.
    ''' </summary>
    Overloads Sub fnGetPowerReferenceLevel(ByVal ePacketType As bt_edr_base.PacketType)
    Overloads Sub fnGetPowerReferenceLevel(ByVal ePacketType As bt_edr_base.PacketType, ByVal PowerRefLevelOffset As Integer)
    Overloads Function fnGetPowerReferenceLevel() As Boolean
    Overloads Function fnGetPowerReferenceLevel(ByVal PowerRefLevelOffset As Integer) As Boolean
    ''' <summary>
    ''' testmodetype is ByRef, so the call can write a text value back to the caller;
    ''' ConfTestMode_hopping below does the same and also returns hopping through a ByRef Boolean.
    ''' </summary>
    Function ConfTestMode(ByVal testmode As bt_edr_base.LoopbackMode, ByRef testmodetype As String) As Boolean
    Function ConfTestMode_hopping(ByVal testmode As bt_edr_base.LoopbackMode, ByRef testmodetype As String, ByRef hopping As Boolean) As Boolean
    Function SetDUTFrequencyLBT(ByVal tx As String, ByVal rx As String) As Boolean
    Function SetDUTFrequencyTXT(ByVal tx As String) As Boolean
    Function setHopping(ByVal Status As Boolean, ByVal Loopback As bt_edr_base.LoopbackMode) As Boolean
    Function SetPacketType(ByVal ptype As bt_edr_base.PacketType, ByRef testmodetype As String) As Boolean
    ''' <summary>
    ''' eTestMode is ByRef, so the loopback mode can be written back by the call and read from the
    ''' caller's variable afterwards.
    ''' </summary>
    Function fnSetPacketType(ByVal ePacketType As bt_edr_base.PacketType, ByRef eTestMode As bt_edr_base.LoopbackMode) As Boolean
    Function SetReferenceLevel(ByVal PowerClass As Integer) As Boolean
    ''' <summary>
    ''' SetReferenceLevel_LE is a Sub, unlike SetReferenceLevel above, so it gives no Boolean for a
    ''' caller to check.
    ''' </summary>
    Sub SetReferenceLevel_LE(ByVal PowerLevel As Integer)
    Function Disconnect() As Boolean
    ''' <summary>
    ''' Returns a String rather than the Boolean used by PageConnect and Disconnect, so a caller has
    ''' to read the text to learn the outcome.
    ''' </summary>
    Function AttemptConnectWIthCurrentSettings() As String
    Function endTestModeConnection() As Boolean
    ''' <summary>
    ''' TestCaseDelay takes an Integer here, but ISignalAnalyzer.TestCaseDelay takes a Single, so
    ''' the same fractional value cannot be passed to both without conversion.
    ''' </summary>
    Sub TestCaseDelay(ByVal t As Integer)
    Overloads Function RefFrequency(ByVal Reference As String, ByVal Frequency As Integer) As Boolean
    Overloads Function RefFrequency(ByVal Reference As String) As Boolean
    Function ENCCBTResult() As String
    Function ENCCBTStatus() As Boolean
    Function ENCStartMeas() As Boolean
    Function Whitening(ByVal ewhitening As bt_edr_base.WhiteningMode) As Boolean
    Function BaseVersion() As String
    Function SupplementalVersion() As String
    Function BERTxLevel(ByVal tx_power_level As Double) As Boolean
    ''' <summary>
    ''' numPackets and Cycles are ByRef, so both can be changed by the call and read back; the
    ''' overload below adds a Repeat flag.
    ''' </summary>
    Overloads Function BERSetPacketType(ByVal ptype As bt_edr_base.PacketType, ByRef numPackets As String, ByVal m_testCaseName As String, ByRef Cycles As Integer) As Boolean
    Overloads Function BERSetPacketType(ByVal ptype As bt_edr_base.PacketType, ByRef numPackets As String, ByVal m_testCaseName As String, ByRef Cycles As Integer, ByVal Repeat As Boolean) As Boolean
    Function BERConfTestMode(ByVal Whitening As bt_edr_base.WhiteningMode) As Boolean
    Function BERConfTestModewithDTX(ByVal Whitening As bt_edr_base.WhiteningMode) As Boolean
    Function BERRepetition() As Boolean
    Function BERPackStat(ByVal num_of_packets As String) As Boolean
    Function BERConfLimits(ByVal ber_limit As String) As Boolean
    Function BERTestnum() As Boolean
    Function BERStartMeas() As Boolean
    Function BERLimitCheck() As Boolean
    Function BERStopMeas() As Boolean
    Function BERCBTStatus() As Boolean
    Function BERGetResults() As String
    Function CheckConnectStatus() As Boolean
    Function ConfModMeas(ByVal iNoOfPackets As Integer, ByVal iMeasurementFreq_MHz As Integer) As Boolean
    Function ModCBTStat() As Boolean
    Function ModGetResults() As String
    Function ModPacketType(ByVal ptype As bt_edr_base.PacketType, ByRef eTestMode As bt_edr_base.LoopbackMode) As Boolean
    Function ModStartMeas() As Boolean
    Function SetModFreq(ByVal freq As String) As Boolean

    ''' <summary>
    ''' Introduced to get the error message from Instrument response in case of error.
    ''' name modified as getErrorMessage to getMessage. To fix the WUPI compile error.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function getMessage() As String
    Function fn_LE_PresettingsForTesting(ByVal iOUTPowerclassLE1 As Boolean, ByVal eTestmode As bt_edr_base.LoopbackMode, ByVal sReferenceClock As String) As Boolean
    ''' <summary>
    ''' The second overload adds iPayloadLength_Byte to the packet type, frequency and payload
    ''' pattern; the shorter form leaves the payload length to the implementation.
    ''' </summary>
    Overloads Function fn_LE_SetModulationCharacteristics_Signal(ByVal ePackettype As bt_edr_base.PacketType, ByVal iFrequency_MHz As Integer, ByVal ePayloadpattern As Payload) As Boolean
    Overloads Function fn_LE_SetModulationCharacteristics_Signal(ByVal ePackettype As bt_edr_base.PacketType, ByVal iFrequency_MHz As Integer, ByVal ePayloadpattern As Payload, ByVal iPayloadLength_Byte As Integer) As Boolean
    Overloads Function fn_LE_SetModulationCharacteristics_Measurement(ByVal NumberOfPackets As Integer) As Boolean
    ''' <summary>
    ''' This overload adds iStartTime and iRange to the packet count.
    ''' </summary>
    Overloads Function fn_LE_SetModulationCharacteristics_Measurement(ByVal NumberOfPackets As Integer, ByVal iStartTime As Integer, ByVal iRange As Integer) As Boolean
    Function fn_LE_ModMeasurementThresholdLimit(ByVal ePackettype As bt_edr_base.PacketType, ByVal Limit As Double) As Boolean
    Function fn_LE_GetModMeasurementThresholdResult() As String
    Function fn_LE_StartModMeasurement() As Boolean
    ''' <summary>
    ''' fn_LE_IsModMesurementReady returns only a Boolean, so a caller checks it before calling
    ''' fn_LE_GetModMeasurementResult for the result text.
    ''' </summary>
    Function fn_LE_IsModMesurementReady() As Boolean
    Function fn_LE_GetModMeasurementResult(ByVal ePackettype As bt_edr_base.PacketType) As String
    ''' <summary>
    ''' Has the same signature as fn_LE_GetModMeasurementResult, so a caller picks between the two
    ''' by name alone.
    ''' </summary>
    Function fn_LE_GetModMeasurementResult_LELR(ByVal ePackettype As bt_edr_base.PacketType) As String
    Function fn_LE_SetTXFrequency(ByVal Frequency As Integer) As Boolean
    Function fn_LE_SetWhitening(ByVal Status As Boolean) As Boolean
    Function fn_LE_SetPacketType(ByVal PacketType As bt_edr_base.PacketType, ByVal eTestmode As bt_edr_base.LoopbackMode) As Boolean
    Overloads Function fn_LE_LR_SetLECoded() As Boolean
    ''' <summary>
    ''' fn_LE_LR_SetLECoded can be called with no argument or with an explicit bt_edr_base.LECoded
    ''' value.
    ''' </summary>
    Overloads Function fn_LE_LR_SetLECoded(ByVal LEncoded As bt_edr_base.LECoded) As Boolean
    Function fn_LE_SetStableModulationIndex(ByVal ePackettype As bt_edr_base.PacketType, ByVal stableModulationIndex As Boolean) As Boolean
    Overloads Function fn_LE_SetPayload(ByVal ePackettype As bt_edr_base.PacketType, ByVal Pattern As Payload) As Boolean
    Overloads Function fn_LE_SetPayload(ByVal ePackettype As bt_edr_base.PacketType, ByVal Pattern As Payload, ByVal iPayloadLength_Byte As Integer) As Boolean
    Function fn_LE_SetTXPower(ByVal Power As Double) As Boolean
    Overloads Function fn_LE_PerDirtyTransmitter(ByVal Status As Boolean) As Boolean
    Overloads Function fn_LE_PerDirtyTransmitter(ByVal Status As Boolean, ByVal bSpecTable As Boolean) As Boolean
    Overloads Function fn_LE_PerCorruptedCRC(ByVal ePackettype As bt_edr_base.PacketType, ByVal Status As Boolean) As Boolean
    ''' <summary>
    ''' Both dirty transmitter and corrupted CRC setters have a longer overload, adding bSpecTable
    ''' and dPercent respectively.
    ''' </summary>
    Overloads Function fn_LE_PerCorruptedCRC(ByVal ePackettype As bt_edr_base.PacketType, ByVal Status As Boolean, ByVal dPercent As Double) As Boolean
    ''' <summary>
    ''' The dirty transmitter parameters mix types: the carrier frequency offset and symbol timing
    ''' error are Integers, the modulation index is a Double, and the frequency drift is only
    ''' switched on or off.
    ''' </summary>
    Function fn_LE_SetDirtyTransmitterParameter(ByVal iCarrierFrequencyOffset_kHz As Integer, ByVal dModulationIndex As Double, ByVal iSymbolTimingError_ppm As Integer, ByVal bPacketfrequencyDrift As Boolean) As Boolean
    Function fn_LE_PerNoOfPackets(ByVal ePackettype As bt_edr_base.PacketType, ByVal NoOfPackets As Integer) As Boolean
    Function fn_LE_PerStartMeasurement() As Boolean
    Function fn_LE_PerStopMeasurement() As Boolean
    Function fn_LE_PerStatus() As Boolean
    ''' <summary>
    ''' Returns status text, while fn_LE_PerStatus above reduces the status to a Boolean.
    ''' </summary>
    Function fn_LE_PerStatus_String() As String
    Function fn_queryErrors() As String
    Function fnSetPacketTypeAndLoopBack(ByVal pkType As bt_edr_base.PacketType, ByVal loopBackMode As bt_edr_base.LoopbackMode) As Boolean
    Function fnBERSetPacketType(ByVal pkType As bt_edr_base.PacketType) As Boolean
    Function fnConfModMeasurement(ByVal iNoOfPackets As Integer, ByVal iMeasurementFreq_MHz As Integer) As Boolean
    ''' <summary>
    ''' This group takes the packet type as a String, while the fn_LE_ and RFGen_ members take
    ''' bt_edr_base.PacketType, so values passed here are not checked by the compiler.
    ''' </summary>
    Function fnStartModMeasurement(ByVal Pktype As String) As Boolean
    Function fnIsModMesurementReady(ByVal pkType As String) As Boolean
    Overloads Function fnGetModMeasurementResult(ByVal pkType As String) As String
    Overloads Function fnGetModMeasurementResult(ByVal pkType As String, ByVal withEXT As Boolean) As String
    Function fnSetModFreq(ByVal pkType As String, ByVal freq As String) As Boolean
    Function fnSetPayLoadBitPattern(ByVal PacketType As bt_edr_base.PacketType, ByVal ePayloadPattern As Payload) As Boolean
    Function fnWriteGPIP(ByVal tempStr As String) As Boolean
    Function fnStartBerMeasurement() As Boolean
    Overloads Function fnGetBerResult() As String
    ''' <summary>
    ''' The second overload adds a delayTime argument, which the status and limit-check members
    ''' below also accept.
    ''' </summary>
    Overloads Function fnGetBerResult(ByVal delayTime As Integer) As String
    Function fnIsBerStatusReady(ByVal delayTime As Integer) As Boolean
    ''' <summary>
    ''' The result comes back through strBerResult, which is a ByRef Double, and the Boolean return
    ''' is separate from it.
    ''' </summary>
    Function fnGetBerResultString(ByRef strBerResult As Double) As Boolean
    Function fnSetSingleBerMeasurment(ByVal flag As Boolean) As Boolean
    Overloads Function fnSetBerPerLimitChecks(ByVal checkBer As Boolean, ByVal checkPer As Boolean) As Boolean
    Overloads Function fnSetBerPerLimitChecks(ByVal checkBer As Boolean, ByVal checkPer As Boolean, ByVal delayTime As Integer) As Boolean
    Function fnSetBerDelayOnOff(ByVal setToOn As Boolean) As Boolean
    Function fnSetBerDTXToSpecTable(ByVal turnOnDTX As Boolean) As Boolean
    Function fnSetBerNumberPacket(ByVal numOfPacket As Integer, ByVal delayTime As Integer) As Boolean
    ''' <summary>
    ''' The result text comes back through the ByRef resultStr; tout and delayTime are two separate
    ''' Integer arguments.
    ''' </summary>
    Function fnCheckandGetBerResult(ByRef resultStr As String, ByVal tout As Integer, ByVal delayTime As Integer) As Boolean
    Overloads Function fnSetRFCompensation(ByVal lossValue As Double) As Boolean
    ''' <summary>
    ''' Each compensation and current-power member has a form with and without a packet type;
    ''' fnGetCurrentPower returns a Single rather than a Double.
    ''' </summary>
    Overloads Function fnSetRFCompensation(ByVal ePacketType As bt_edr_base.PacketType, ByVal lossValue As Double) As Boolean
    Overloads Function fnGetCurrentPower() As Single
    Overloads Function fnGetCurrentPower(ByVal ePacketType As bt_edr_base.PacketType) As Single
    Overloads Function fnSetAnalyzerSettings(ByVal ePacketType As bt_edr_base.PacketType, ByVal iTXFrequency_MHz As Integer) As Boolean
    Overloads Function fnSetAnalyzerSettings(ByVal ePacketType As bt_edr_base.PacketType, ByVal iTXFrequency_MHz As Integer, ByVal iPayloadLength_Byte As Integer) As Boolean
    Function fnCheckPowerMaxOrMin(ByVal checkMaxMin As Boolean) As Boolean
    Function fnModMeasurementThresholdLimit(ByVal iFreq As Double) As Boolean
    Function fnSetRxTxFreq(ByVal rx As Integer, ByVal tx As Integer, ByVal testMode As bt_edr_base.LoopbackMode) As Boolean
    Function fnSetTxPowerLevel(ByVal tx_power_Level As Double) As Boolean
    Overloads Function fnGetPowerControlResponse(ByVal bEnhancedPowerControlSupported As Boolean, ByRef eGFSKModulation As bt_edr_base.PowerControlResponse) As Boolean
    ''' <summary>
    ''' The longer overload returns three responses through ByRef parameters, one per modulation,
    ''' while the shorter form returns only the GFSK response.
    ''' </summary>
    Overloads Function fnGetPowerControlResponse(ByVal bEnhancedPowerControlSupported As Boolean, ByRef eGFSKModulation As bt_edr_base.PowerControlResponse, ByRef ePi4DQPSKModulation As bt_edr_base.PowerControlResponse, ByRef e8DPSKModulation As bt_edr_base.PowerControlResponse) As Boolean
    Function RFGen_TxLevel(ByVal tx_power_level As Double) As Boolean
    Function RFGen_RFon(ByVal Status As Boolean) As Boolean
    Overloads Function RFGen_SetFrequency(ByVal Frequency As Integer) As Boolean
    ''' <summary>
    ''' The second overload adds Unit as a String, so the unit is not checked by the compiler.
    ''' </summary>
    Overloads Function RFGen_SetFrequency(ByVal Frequency As Integer, ByVal Unit As String) As Boolean
    Overloads Function RFGen_SetPacketType(ByVal PacketType As bt_edr_base.PacketType) As Boolean
    Overloads Function RFGen_SetPacketType(ByVal PacketType As bt_edr_base.PacketType, ByVal Length As String) As Boolean
    Function RFGen_SetPayload(ByVal Payload As String) As Boolean
    Overloads Function RFGen_SetMasterBDAddress() As Boolean
    ''' <summary>
    ''' RFGen_SetMasterBDAddress can be called with no address or with one given as a String.
    ''' </summary>
    Overloads Function RFGen_SetMasterBDAddress(ByVal BDAddress As String) As Boolean
    Function RFGen_SetRFCompensation(ByVal RXLoss As Double, ByVal TXLoss As Double) As Boolean
    Function RFGen_SetRefFrequ(ByVal Reference As String) As Boolean
    ''' <summary>
    ''' m_bdAddrCbt is a read-write property on the interface, so each implementation must provide
    ''' both a getter and a setter.
    ''' </summary>
    Property m_bdAddrCbt() As String

    ReadOnly Property ShortName() As String
    ''' <summary>
    ''' Configuration is a Sub taking the RF port type, IO type and configuration string together,
    ''' so none of them can be read back through it.
    ''' </summary>
    Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String)
    ''' <summary>
    ''' TestModeDelay and PowerControlDelay are read-write Integers whose unit is not fixed by this
    ''' interface.
    ''' </summary>
    Property TestModeDelay() As Integer
    Property PowerControlDelay() As Integer
    ReadOnly Property Simulated() As Boolean
    ReadOnly Property Bluetooth5Compatible() As Boolean

End Interface
