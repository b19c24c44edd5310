''' <summary>
''' Interface description for the power supply drivers
''' </summary>
Public Interface IPowerSupply
    ''' <summary>
    ''' This interface declares no Initialize, Reset, Close or Simulated. Code that handles drivers
    ''' generically cannot call those members on a power supply through it.
    ''' </summary>
    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)

    Property Voltage() As Double
    Property Current() As Double
    Function PowerOn() As Boolean
    Function PowerOff() As Boolean
    ''' <summary>
    ''' MaxVoltage and MaxCurrent are read-only. The driver decides what limits they report.
    ''' </summary>
    ReadOnly Property MaxVoltage() As Double
    ReadOnly Property MaxCurrent() As Double

End Interface
