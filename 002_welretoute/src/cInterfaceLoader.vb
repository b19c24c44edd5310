' Loads an assembly from a file path and returns a new instance of the first public, non-abstract
' type in it that implements an interface with the given name, or Nothing when no type qualifies.
' Load failures are rethrown to the caller.
Imports System.Reflection

Public Class cInterfaceLoader

    Public Sub New()

    End Sub

    Public Function loadInterfacebyDllFileName(ByVal filename As String, ByVal interfaceName As String) As Object
        Dim interfaceTypes() As Type
        Dim assemblyDLL As System.Reflection.Assembly
        Dim ex As Exception

        Try
            assemblyDLL = System.Reflection.Assembly.LoadFrom(filename)
        Catch ex
            Throw ex
        End Try

        interfaceTypes = assemblyDLL.GetTypes()

        Dim currentType As Type
        Dim currentInterface As Type
        For Each currentType In interfaceTypes
            If (currentType.IsPublic() AndAlso (currentType.Attributes() And System.Reflection.TypeAttributes.Abstract) <> System.Reflection.TypeAttributes.Abstract) Then
                ' The True argument makes the interface name match ignore case.
                currentInterface = currentType.GetInterface(interfaceName, True)
                If Not IsNothing(currentInterface) Then
                    Return assemblyDLL.CreateInstance(currentType.FullName)
                End If
            End If
        Next
        Return Nothing
    End Function

End Class
