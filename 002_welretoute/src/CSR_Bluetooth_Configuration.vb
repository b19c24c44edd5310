''' <summary>
''' Serializable settings holders, each with an empty-by-default connection string; the third also
''' keeps two file paths and an integer starting at 1.
''' </summary>
<Serializable()> Public Class CSR_USB_Config
    Public ConnectionString As String = ""
End Class

<Serializable()> Public Class CSR_SPI_Config
    Public ConnectionString As String = ""
End Class

<Serializable()> Public Class CSR_uEnergy_Config
    Public ConnectionString As String = ""
    Public CsKeyFile As String = ""
    Public xbvFirmwareFile As String = ""
    Public csCache As Integer = 1
End Class
