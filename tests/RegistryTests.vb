''' <summary>
''' The library's settings under LocalMachine (RegistryHandler).
''' </summary>
Public Class RegistryTests
    <Fact>
    Public Sub SetKeyCreatesAMissingSettingsKeyAndGetKeyReadsTheValueBack()
        ' Reset clears the settings first, so SetKey must create the missing key before GetKey
        ' reads "v" back.
        RegistryHandler.Reset()
        Assert.True(RegistryHandler.SetKey("K", "v"))
        Dim value As Object = Nothing
        Assert.True(RegistryHandler.GetKey("K", "", value))
        Assert.Equal("v", value)
    End Sub
End Class
