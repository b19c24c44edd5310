''' <summary>
''' The settings, shared state and helpers that every part of the library reads as ute.X. The
''' host test engine sets the paths and flags before it runs a test case; each has a plain default
''' under the CommonApplicationData folder that Tree_Interface already uses.
''' </summary>
Public Module ute_Globals

#Region "Command names"
    ' The names of Tree_Interface.CommandNameList without their spaces.
    Public gs_CommandName_Classic_Reset As String = "Reset"
    ''' <summary>
    ''' cTwoWiresCommandHelper.AEParameters matches cOutCommands.sCommandName against these names
    ''' with an exact, case-sensitive Select Case, so a command name must be spelled just like
    ''' these. cInterface.selectInterfaceCommand ignores spaces and case, so tree lookups still find
    ''' "LE Test End" as "LETestEnd".
    ''' </summary>
    Public gs_CommandName_Classic_SEF As String = "SetEventFilter"
    Public gs_CommandName_Classic_WSE As String = "WriteScanEnable"
    Public gs_CommandName_Classic_EDUTM As String = "EnableTestMode"
    Public gs_CommandName_LE_Reset As String = "LEReset"
    ''' <summary>
    ''' In AEParameters this name reads 3 trailing parameter bytes, the enhanced form 4, the
    ''' receiver test 1 and the enhanced receiver test 3.
    ''' </summary>
    Public gs_CommandName_LE_TxTest As String = "LETransmitterTest"
    Public gs_CommandName_LE_RxTest As String = "LEReceiverTest"
    Public gs_CommandName_LE_TxTest_2M As String = "LEEnhancedTransmitterTest"
    Public gs_CommandName_LE_RxTest_2M As String = "LEEnhancedReceiverTest"
    Public gs_CommandName_LE_TestEnd As String = "LETestEnd"
    ' The OUT command file's own commands that switch the OUT on and off.
    Public gs_CommandName_SwitchOn As String = "SwitchOn"
    Public gs_CommandName_SwitchOff As String = "SwitchOff"
#End Region

#Region "Paths"
    ''' <summary>
    ''' Module fields are initialised once, in this textual order, so the paths below copy this
    ''' value then; assigning gsBaseFolder later does not move them. The trailing backslash lets the
    ''' names below be appended directly.
    ''' </summary>
    Public gsBaseFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\LorroTro\Bluetooth RF Test Solution\"
    ''' <summary>
    ''' StartupPath has no trailing separator, which is why gsTestInstrumentPath appends one.
    ''' </summary>
    Public gsStartPath As String = System.Windows.Forms.Application.StartupPath
    Public gsOutputPath As String = gsBaseFolder & "Output\"
    Public gsCalFilePath As String = gsBaseFolder & "Calibration\"
    Public gsTreeFolderPath As String = gsBaseFolder & "Command Trees\"
    ''' <summary>
    ''' AppendErrorToLogFile creates this folder on first use.
    ''' </summary>
    Public gsEdrErrorLogPath As String = gsBaseFolder & "Logs\"
    Public gsTestInstrumentPath As String = gsStartPath & "\"
    Public gsInstrumentConfigurationPath As String = gsBaseFolder & "Instrument Configurations\"
    ''' <summary>
    ''' A bare file name; callers supply the folder.
    ''' </summary>
    Public gsDefaultOutCmdFileName As String = "OutCommands.xml"
    Public gsBtcliConfigPath As String = gsBaseFolder & "BTCLI_Config.xml"
    Public gsAdbConfigPath As String = gsBaseFolder & "ADB_Config.xml"
    Public gsSerialConfigPath As String = gsBaseFolder & "Serial_Config.xml"
    Public gsEmmiConfigPath As String = gsBaseFolder & "EMMI_Config.xml"
    Public gsSSH_ConfigPath As String = gsBaseFolder & "SSH_Config.xml"
    Public gsCSRUSB_ConfigPath As String = gsBaseFolder & "CSRUSB_Config.xml"
    Public gsCSRSPI_ConfigPath As String = gsBaseFolder & "CSRSPI_Config.xml"
    Public gsCSRUE_ConfigPath As String = gsBaseFolder & "CSRuEnergy_Config.xml"
#End Region

#Region "Test system and OUT"
    Public gsOutCode As String = ""
    Public gsOutSample As String = ""
    Public gsVersion As String = "1.0"
    Public gsTestSpecification As String = "RF-PHY 5.0"
    Public gsTemperature As String = "normal"
    Public gsVoltage As String = "normal"
    Public gsSetup As String = ""
    Public gsRefClkSet As String = "All_Internal"
    Public gsPopupTitle As String = "Bluetooth RF Test Solution"
    Public gs_PowerClassStringOutput As String = ""
    Public gs_PowerClassLEStringOutput As String = ""
    Public gs_DefaultInstrumentConfigurationFile_Live As String = "Live.xml"
    Public gs_DefaultInstrumentConfigurationFile_Pretest As String = "Pretest.xml"
    Public gs_DefaultInstrumentConfigurationFile_Sim As String = "Simulation.xml"
    Public gsCbtValidatedVersion As String() = {}
    Public gsCmwBaseValidatedVersion As String() = {}
    Public gsCmwSuppValidatedVersion As String() = {}
    Public guActiveInstrumentConfiguration As cInstrumentConfiguration
    Public giNumOfSpaces As Integer = 40
#End Region

#Region "Flags and values"
    Public gsEmmiMode As Boolean = False
    Public gsPSActive As Boolean = False
    Public gbADBForceWindowClosure As Boolean = False
    Public gbBTTCPIP_KeepConnectionOpen As Boolean = False
    Public gbDelayedLoopback As Boolean = False
    Public gbEarlyAborted As Boolean = False
    Public gbSATraceActivate As Boolean = False
    Public gbSkipCBTReset As Boolean = False
    Public gbSkipSUReset As Boolean = False
    Public gdErrorLogFileSizeInMegabyte As Double = 2
    Public gdPSDelayTimeSec As Double = 1
    Public gdPSDeltaCableLossVoltage As Double = 0
    Public gdPSMaxVoltage As Double = 5
    Public gdPSPresentMaxCurrent As Double = 1
    Public gdPathComp_MaxRefDiff As Double = 1
    Public dRefLevel As Double = 20.0
#End Region

#Region "Charts and instruments"
    ''' <summary>
    ''' Nothing until a form is assigned to it.
    ''' </summary>
    Public gfChart As cChartForm
    Public gfChartCopy As cChartForm

    ' Indexed by InstrumentType.
    Public InstrumentNames As String() = {"Spectrum Analyzer", "Signal Generator", "Power Meter", "Positioner", "Base Station Simulator", _
                                          "Bluetooth Signaling Unit", "Switch Unit", "Step Attenuator", "Signal Analyzer", "Bluetooth Tester", _
                                          "Bluetooth OUT", "Reference Antenna", "Power Supply", "Instrument"}
    ''' <summary>
    ''' Parallel to InstrumentNames: both have 14 entries and the same index must mean the same
    ''' instrument, so entries are added or moved in both together. Entries 5 and 9 share
    ''' IBluetoothTester.
    ''' </summary>
    Public InstrumentInterfaces As String() = {"ISpectrumAnalyzer", "ISignalGenerator", "IPowerMeter", "IPositioner", "IBaseStationSimulator", _
                                               "IBluetoothTester", "ISwitchUnit", "IStepAttenuator", "ISignalAnalyzer", "IBluetoothTester", _
                                               "IBtOut", "IReferenceAntenna", "IPowerSupply", "IInstrumentBase"}
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Two hex characters a byte; a leading "0x" and spaces are ignored. An X, the wildcard of
    ''' the expected answers, reads as 0. An odd count of digits reads as if a leading 0 were written.
    ''' </summary>
    Public Function HexStringToByteArray(ByVal hex As String) As Byte()
        ' The "0x" prefix is stripped before X becomes 0, or the prefix itself would turn into
        ' "00". Example: "0x01 2X" becomes "012X", then "0120", giving bytes 01 20; "0xABC"
        ' becomes "0ABC", giving 0A BC. An empty string gives an empty array, and any other
        ' non-hex character throws in Convert.ToByte.
        hex = hex.Replace(" ", "")
        If hex.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then hex = hex.Substring(2)
        hex = hex.Replace("X", "0").Replace("x", "0")
        If hex.Length Mod 2 = 1 Then hex = "0" & hex
        Dim bytes(hex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            bytes(i) = Convert.ToByte(hex.Substring(2 * i, 2), 16)
        Next
        Return bytes
    End Function

    ''' <summary>
    ''' Values above FF throw OverflowException.
    ''' </summary>
    Public Function HexStringToByte(ByVal hex As String) As Byte
        Return Convert.ToByte(hex, 16)
    End Function

    ''' <summary>
    ''' No leading zeros: 10 gives "A".
    ''' </summary>
    Public Function UintToHexString(ByVal value As UInteger) As String
        Return value.ToString("X")
    End Function

    ''' <summary>
    ''' Characters outside ASCII come out as "?".
    ''' </summary>
    Public Function AsciStringToByteArray(ByVal text As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(text)
    End Function

    Public Function ByteArrayToAsciString(ByVal bytes As Byte()) As String
        Return System.Text.Encoding.ASCII.GetString(bytes)
    End Function

    ''' <summary>
    ''' BitConverter gives "01-2F"; dropping the hyphens gives "012F", which HexStringToByteArray
    ''' reads back.
    ''' </summary>
    Public Function ByteArrayToString(ByVal bytes As Byte()) As String
        Return BitConverter.ToString(bytes).Replace("-", "")
    End Function

    ''' <summary>
    ''' Math.Round rounds halves to even: RoundTo(2.5, 0) is 2 and RoundTo(3.5, 0) is 4.
    ''' </summary>
    Public Function RoundTo(ByVal value As Double, ByVal digits As Integer) As Double
        Return Math.Round(value, digits)
    End Function

    ''' <summary>
    ''' 0 dBm gives 1 mW, 20 dBm gives 100 mW.
    ''' </summary>
    Public Function dBmTomW(ByVal dBm As Double) As Double
        Return 10 ^ (dBm / 10)
    End Function

    ''' <summary>
    ''' 100 mW gives 20 dBm; 0 mW gives negative infinity and a negative value gives NaN.
    ''' </summary>
    Public Function mWTodBm(ByVal mW As Double) As Double
        Return 10 * Math.Log10(mW)
    End Function

    ''' <summary>
    ''' A missing file throws FileNotFoundException. The caller casts the result to the type it
    ''' passed in, as cTwoWiresCommandHelper does with CommPort.
    ''' </summary>
    Public Function LoadConfigurationFromXml(ByVal fileName As String, ByVal type As System.Type) As Object
        Using stream As New System.IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
            Return New System.Xml.Serialization.XmlSerializer(type).Deserialize(stream)
        End Using
    End Function

    ''' <summary>
    ''' FileMode.Create overwrites an existing file. The serializer uses the object's runtime type,
    ''' so LoadConfigurationFromXml must be given that same type.
    ''' </summary>
    Public Sub WriteConfigurationToXml(ByVal fileName As String, ByVal obj As Object)
        Using stream As New System.IO.FileStream(fileName, IO.FileMode.Create)
            Dim serializer As New System.Xml.Serialization.XmlSerializer(obj.GetType())
            serializer.Serialize(stream, obj)
        End Using
    End Sub

    ''' <summary>
    ''' Appends a time-stamped line to Error.Log in gsEdrErrorLogPath.
    ''' </summary>
    Public Sub AppendErrorToLogFile(ByVal text As String)
        ' CreateDirectory does nothing when the folder exists; without it, the first append to a
        ' new log folder would fail, whereas AppendAllText creates the file itself.
        IO.Directory.CreateDirectory(gsEdrErrorLogPath)
        IO.File.AppendAllText(IO.Path.Combine(gsEdrErrorLogPath, "Error.Log"), DateTime.Now.ToString() & ": " & text & vbCrLf)
    End Sub
#End Region

End Module
