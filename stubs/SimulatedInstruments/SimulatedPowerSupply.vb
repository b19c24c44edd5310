' Stands in for a power supply driver (IPowerSupply), which powers the device under test. It
' holds the set voltage (at most MaxVoltage), the current limit and whether the output is on.

Public Class SimulatedPowerSupply
    Inherits SimulatedInstrumentBase
    Implements IPowerSupply

    Public Event ErrorOccurred(ByVal ErrorString As String) Implements IPowerSupply.ErrorOccurred
    Public Event CommandDone(ByVal InfoString As String) Implements IPowerSupply.CommandDone

    Private mVoltage As Double
    Private mCurrent As Double
    Private mOutputOn As Boolean

    Protected Overrides ReadOnly Property Kind As String
        Get
            Return "Power Supply"
        End Get
    End Property

    ''' <summary>
    ''' Output off, 0 V, no current.
    ''' </summary>
    Public Overrides Function Reset() As Boolean
        mOutputOn = False
        mVoltage = 0
        mCurrent = 0
        Return True
    End Function

    ''' <summary>
    ''' In V. A setting above MaxVoltage gives MaxVoltage.
    ''' </summary>
    Public Property Voltage As Double Implements IPowerSupply.Voltage
        Get
            Return mVoltage
        End Get
        Set(ByVal value As Double)
            mVoltage = Math.Min(value, MaxVoltage)
        End Set
    End Property

    ''' <summary>
    ''' The current limit, in A.
    ''' </summary>
    Public Property Current As Double Implements IPowerSupply.Current
        Get
            Return mCurrent
        End Get
        Set(ByVal value As Double)
            mCurrent = value
        End Set
    End Property

    Public Function PowerOn() As Boolean Implements IPowerSupply.PowerOn
        mOutputOn = True
        Return True
    End Function

    Public Function PowerOff() As Boolean Implements IPowerSupply.PowerOff
        mOutputOn = False
        Return True
    End Function

    Public ReadOnly Property MaxVoltage As Double Implements IPowerSupply.MaxVoltage
        Get
            Return 30
        End Get
    End Property

    Private ReadOnly Property NotSupported_MaxCurrent As Double Implements IPowerSupply.MaxCurrent
        Get
            Throw New NotSupportedException()
        End Get
    End Property
End Class
