''' <summary>
''' Declares a driver with Initialize, Reset, Close and Configure calls returning Boolean, a
''' read-only ShortName, and events for errors, finished commands, HCI traffic and test mode.
''' </summary>
Public Interface IBtOut
    Event ErrorOccurred(ByVal ErrorString As String)
    Event CommandDone(ByVal InfoString As String)
    Event HciCommandSent(ByVal HciString As String)
    Event HciEventReceived(ByVal HciEvent As String)
    Event TestModeEnabled()

    Function Initialize() As Boolean
    Function Reset() As Boolean
    Function Close() As Boolean
    Function Configure() As Boolean

    ReadOnly Property ShortName() As String

End Interface
