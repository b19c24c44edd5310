''' <summary>
''' Defines a family of exception types rooted at BTFRException, itself derived from Exception, so a
''' handler can catch the whole family at once or a single kind. Each type only forwards the three
''' usual constructor shapes (none, a message, a message plus an inner exception) to its base and
''' adds no state. CBTException and EarlyExitException derive from InstrumentsException rather than
''' directly from the root. BTCLI relies on these distinct types to decide whether to fill message
''' placeholders or pass an exception on as it is.
''' </summary>
Public Class BTFRException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    ''' <summary>
    ''' Keeping the inner exception lets a rewrapped failure still expose its original cause.
    ''' </summary>
    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

''' <summary>
''' BTCLI treats messages of this type as templates: its catch blocks replace &lt;COMMANDNAME&gt;,
''' &lt;INTERFACE&gt;, &lt;SENT&gt; and &lt;STEP&gt; before rethrowing.
''' </summary>
Public Class GenericException
    Inherits BTFRException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

''' <summary>
''' Thrown by BTCLI when writing a command to the program fails.
''' </summary>
Public Class EMMIException
    Inherits BTFRException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

''' <summary>
''' A sibling of GenericException, not a subclass, so a Catch for GenericException does not
''' intercept it; BTCLI.Initialize rethrows it as it is.
''' </summary>
Public Class OUTException
    Inherits BTFRException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

Public Class USERCancelException
    Inherits BTFRException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

Public Class InstrumentsException
    Inherits BTFRException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

Public Class NotAppliccableException
    Inherits BTFRException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

''' <summary>
''' Thrown by BTCLI for unsupported command names, missing test parameters and unreadable replies.
''' </summary>
Public Class TestCaseException
    Inherits BTFRException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

Public Class USBLicenseExeption
    Inherits BTFRException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

''' <summary>
''' Caught by any handler for InstrumentsException or BTFRException as well as its own type.
''' </summary>
Public Class CBTException
    Inherits InstrumentsException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class

Public Class RFPath_Compensation_Exception
    Inherits BTFRException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class


''' <summary>
''' Like CBTException, it falls under InstrumentsException handlers.
''' </summary>
Public Class EarlyExitException
    Inherits InstrumentsException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, _
                   ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class
