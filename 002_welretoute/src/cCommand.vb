''' <summary>
''' One OUT command of a link: its steps (cStep) and its last test status, 0 not run, 1 passed,
''' 2 failed.
''' </summary>
Public Class cCommand
    Public sName As String = ""
    Public iStatus As Integer = 0
    Public stepList As New ArrayList

    ' The serializer fills the fields itself, so no first step is made here.
    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String)
        sName = name
        addStep()
    End Sub

    Public Sub addStep()
        stepList.Add(New cStep())
    End Sub

    Public Function selectInterfaceCommandStep(ByVal index As Integer) As cStep
        Return CType(stepList(index), cStep)
    End Function
End Class
