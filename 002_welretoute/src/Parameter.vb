''' <summary>
''' Serializable record of one test parameter, as returned by ITestCase.ParameterList.
''' ParameterValue is typed Object, so it takes any value, and ParameterType tags its kind.
''' </summary>
<Serializable()> _
Public Structure Parameter
    Public ParameterName As String
    Public ParameterDescription As String
    Public ParameterType As ParameterType
    Public ParameterValue As Object
    Public ParameterRequired As Boolean
    Public CustomParameterIndex As Integer
    Public ParameterGroup As String
End Structure

Public Enum ParameterType As Byte
    ptBYTE = 0
    ptINTEGER = 1
    ptFLOAT = 2
    ptBOOLEAN = 3
    ptSTRING = 4
    ptCUSTOM = 5
    ptCUSTOMARRAY = 6
End Enum
