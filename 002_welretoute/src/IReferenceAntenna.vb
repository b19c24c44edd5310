''' <summary>
''' Interface description for the Reference Antenna drivers
''' </summary>
Public Interface IReferenceAntenna

    Event ErrorOccurred(ByVal errorString As String)
    Event CommandDone(ByVal InfoString As String)

    Function Initialize() As Boolean
    Function Reset() As Boolean
    Function Close() As Boolean
    Function SelfTest() As SelfTestResult
    Function Calibrate() As CalibrationResult
    Function Configure() As Boolean

    ReadOnly Property ShortName() As String
    ''' <summary>
    ''' Configuration is a read-write String property here, not the Sub used by most of the other
    ''' instrument interfaces.
    ''' </summary>
    Property Configuration() As String
    ''' <summary>
    ''' Gain is keyed by a Frequency argument in both GetGain and SetGain rather than held as a
    ''' single property.
    ''' </summary>
    Function GetGain(ByVal Frequency As Double) As Double
    Function SetGain(ByVal Frequency As Double, ByVal Gain As Double) As Boolean

    Property ModelNumber() As String
    Property SerialNumber() As String
    Property Manufacturer() As String
    ''' <summary>
    ''' LastCalibrationDate is a String, so this interface enforces no date format.
    ''' </summary>
    Property LastCalibrationDate() As String

End Interface
