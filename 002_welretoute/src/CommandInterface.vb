''' <summary>
''' Serializable holder for a program file name, an argument string and an integer timeout (default
''' 5), all settable at once through the three-argument constructor.
''' </summary>
<Serializable()> Public Class CommandInterface
    Public FileName As String = ""
    Public Arguments As String = ""
    Public Timeout As Integer = 5

    Public Sub New()

    End Sub
    Public Sub New(ByVal name As String, ByVal arg As String, ByVal timeout_arg As Integer)
        FileName = name
        Arguments = arg
        Timeout = timeout_arg
    End Sub

End Class
