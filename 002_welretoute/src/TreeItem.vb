''' <summary>
''' The root of the OUT command tree that Tree_Interface saves as XML: one cInterface per
''' cOUT_Command_Definition_Dialog.InterfaceNameList entry, in that order.
''' </summary>
Public Class TreeItem
    Public VersionKey As Integer
    Public interfaceList As cInterface()

    Public Sub New()
        Dim names() As String = cOUT_Command_Definition_Dialog.InterfaceNameList
        ReDim interfaceList(names.Length - 1)
        For i As Integer = 0 To names.Length - 1
            interfaceList(i) = New cInterface(names(i))
        Next
    End Sub

    ''' <summary>
    ''' The interface with this friendly name, or Nothing.
    ''' </summary>
    Public Function selectTree_Interface(ByVal name As String) As cInterface
        Dim index As Integer = selectTree_InterfaceIndex(name)
        If index < 0 Then Return Nothing
        Return interfaceList(index)
    End Function

    Public Function selectTree_Interface(ByVal index As Integer) As cInterface
        Return interfaceList(index)
    End Function

    ''' <summary>
    ''' The position of the interface with this friendly name, or -1.
    ''' </summary>
    Public Function selectTree_InterfaceIndex(ByVal name As String) As Integer
        For i As Integer = 0 To interfaceList.Length - 1
            If interfaceList(i).sName = name Then Return i
        Next
        Return -1
    End Function
End Class
