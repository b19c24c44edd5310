Imports System.IO
Imports System.Reflection.Assembly
Imports System.Runtime.Serialization


#Region "REFANT data class"

''' <summary>
''' The following class contains information and results for reference antenna
''' calibrations.
''' </summary>
''' <remarks>the class can be saved as binary XML file.</remarks>
<Serializable> _
Public Class ReferenceAntennaCalibrationData
  Public ModelNumber As String
  Public SerialNumber As String
  Public DateOfCalibration As String
  Public Manufacturer As String
  Public Results() As FrequencyGainPair
  Public NumberOfResults As Integer
  Public AntennaType As AntennaType

  'initialize object
  Public Sub New()
    ' Upper bound 1000 gives 1001 slots; NumberOfResults, not the array length, says how many
    ' hold results.
    ReDim Results(1000)
  End Sub

End Class

#End Region

#Region "Structure to gold various information"

''' <summary>
''' Define an instruments property set
''' </summary>
''' <remarks>This set of instruments can be saved as an XML file </remarks>
<Serializable> _
Public Class cInstrumentConfiguration
  Public Instruments() As Instrument
  Public InstrumentCount As Integer
  Public InstrumentConfigurationFileName As String
  Public InstrumentConfiguruationDescription As String

  'initialize object
  Public Sub New()
    ' Upper bound 20 gives 21 slots; InstrumentCount tracks how many are in use.
    ReDim Instruments(20)
  End Sub
End Class

''' <summary>
''' Define an instruments property set
''' </summary>
''' <remarks>This set of instruments can be saved as an XML file </remarks>
<Serializable> _
Public Structure Instrument
  'Holds instrument properties
  Public InstrumentName As String
  Public InstrumentDescription As String
  Public InstrumentDllFile As String
  Public InstrumentConfiguration As String
  Public InstrumentIOConfiguration As InstrumentIOConfigurationTypes

  ''' <summary>
  ''' Marked optional so saved data that lacks this field still deserializes.
  ''' </summary>
  <OptionalField()>
  Public InstrumentRFPortConfiguration As InstrumentRFPortConfigurationTypes


  Public InstrumentGPIBConfiguration As String
  Public InstrumentTCPIPConfiguration As String

  ''' <summary>
  ''' Runs before any field is read from the stream, so data saved without the RF port field keeps
  ''' None.
  ''' </summary>
  <System.Runtime.Serialization.OnDeserializing()> _
  Private Sub MissingRFPortConfiguration_505(ByVal sc As StreamingContext)
    InstrumentRFPortConfiguration = InstrumentRFPortConfigurationTypes.None
  End Sub
End Structure

#End Region

#Region "Structures used to define tests"

''' <summary>
''' Defines the parameters used in a test defined in the test configuration file
''' </summary>
<Serializable>
Public Class cTestDefinition

  Public TestName As String
  Public TestDescription As String
  Public TestCaseFileName As String
  ''' <summary>
  ''' Stays Nothing until assigned; no constructor sizes it.
  ''' </summary>
  Public Parameters() As Parameter

End Class


#End Region
