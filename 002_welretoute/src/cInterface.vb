''' <summary>
''' One link of the OUT command tree with one cCommand per Tree_Interface.CommandNameList entry,
''' in that order.
''' </summary>
Public Class cInterface
    Public sName As String = ""
    Public commandList As cCommand() = {}

    ' The serializer fills the fields itself.
    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String)
        sName = name
        ReDim commandList(Tree_Interface.CommandNameList.Length - 1)
        For i As Integer = 0 To commandList.Length - 1
            commandList(i) = New cCommand(Tree_Interface.CommandNameList(i))
        Next
    End Sub

    ''' <summary>
    ''' The command of this name, spaces ignored ("LE Test End" and "LETestEnd" are the same), or
    ''' Nothing.
    ''' </summary>
    Public Function selectInterfaceCommand(ByVal name As String) As cCommand
        For Each command As cCommand In commandList
            If command.sName.Replace(" ", "").ToUpper = name.Replace(" ", "").ToUpper Then Return command
        Next
        Return Nothing
    End Function

    Public Function selectInterfaceCommand(ByVal index As Integer) As cCommand
        Return commandList(index)
    End Function
End Class
