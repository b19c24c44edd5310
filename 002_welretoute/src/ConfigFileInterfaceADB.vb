''' <summary>
''' ConfigFileInterface for ADB: edits the program path and arguments stored in gsAdbConfigPath,
''' the file ADB.Initialize reads.
''' </summary>
Public Class ConfigFileInterfaceADB
    Inherits ConfigFileInterface

    Public Sub New()
        MyBase.New("ADB")
    End Sub

End Class
