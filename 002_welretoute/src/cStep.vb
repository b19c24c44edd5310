''' <summary>
''' One step of an OUT command: the text sent and the answer expected.
''' </summary>
Public Class cStep
    Public sSend As String = ""
    Public sReceive As String = ""
End Class
