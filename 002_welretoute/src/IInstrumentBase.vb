Imports ute.ute_instrument_driver_contract

''' <summary>
''' Base interface for all instruments. 
''' It provides the defaul set of Methods and Properties that every instrument must implement
''' </summary>
''' <remarks>
''' Standard UTE layers used in this module are:
''' </remarks>
Public Interface IInstrumentBase

    ''' <summary>
    ''' Every driver that implements this interface must provide all of these members. Adding a
    ''' member or changing a signature breaks every implementing class.
    ''' </summary>
    Function Initialize() As Boolean
    Function Reset() As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean
    Function IOTimeout(ByVal timeout As String) As Boolean
    ReadOnly Property ShortName() As String
    ReadOnly Property SupportedIO() As InstrumentIOConfigurationTypes
    Sub Configuration(ByVal RFPortType As InstrumentRFPortConfigurationTypes, ByVal IOType As InstrumentIOConfigurationTypes, ByVal InstrumentConfiguration As String)
    ReadOnly Property DeviceName() As String
    ''' <summary>
    ''' Declared Default, so a caller can write instrument(type) to read SupportedRFPorts. An
    ''' interface allows only one default property.
    ''' </summary>
    Default ReadOnly Property SupportedRFPorts(ByVal instrumentType As String) As InstrumentRFPortConfigurationTypes
    Function WriteToInstrument(ByVal CommandString As String) As Boolean
    ''' <summary>
    ''' The text read comes back through the ByRef argument, which overwrites the caller's variable.
    ''' The Boolean is a separate result.
    ''' </summary>
    Function ReadFromInstrument(ByRef ReadString As String) As Boolean
    Function SerialPollFromInstrument(ByVal SerialPollTimeout As Integer) As String
    ReadOnly Property Version() As String
    ReadOnly Property Description() As String
    ReadOnly Property DefaultConfigurationString() As String
    ReadOnly Property ShortDescription() As String
    ReadOnly Property Simulated() As Boolean

End Interface
