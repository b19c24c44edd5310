' Stands in for the RF cabling of a test bench: what the signal generators and the Bluetooth
' tester send reaches the signal analyzer and the power meter, less one path loss. The switch unit
' sets that loss from its configuration (see SimulatedSwitchUnit).

''' <summary>
''' One transmitter: a signal generator (a carrier) or the Bluetooth tester's generator (bursts).
''' </summary>
Friend Class RFSource
    Friend FrequencyMHz As Double
    Friend LevelDbm As Double
    Friend IsOn As Boolean
    ''' <summary>
    ''' Sends bursts (packets) rather than a carrier.
    ''' </summary>
    Friend Bursted As Boolean
End Class

Friend Module SimulatedRF
    ''' <summary>
    ''' Loss from every source to every measuring instrument, in dB.
    ''' </summary>
    Friend PathLoss_dB As Double = 0
    ''' <summary>
    ''' The sources whose driver is initialized and not closed.
    ''' </summary>
    Friend ReadOnly Sources As New List(Of RFSource)
    ''' <summary>
    ''' A burst takes this part of the time.
    ''' </summary>
    Friend Const BURST_DUTY As Double = 0.6

    ''' <summary>
    ''' Power in mW received at centerMHz within bandwidthMHz from the sources that are on. A
    ''' bursted source counts with burstWeight: 1 inside a burst, 0 between bursts, BURST_DUTY on
    ''' average.
    ''' </summary>
    Friend Function ReceivedPower_mW(ByVal centerMHz As Double, ByVal bandwidthMHz As Double, ByVal burstWeight As Double) As Double
        Dim total As Double = 0
        For Each source As RFSource In Sources
            If source.IsOn AndAlso Math.Abs(source.FrequencyMHz - centerMHz) <= bandwidthMHz / 2 Then
                total += DbmToMw(source.LevelDbm - PathLoss_dB) * If(source.Bursted, burstWeight, 1.0)
            End If
        Next
        Return total
    End Function

    Friend Function DbmToMw(ByVal dBm As Double) As Double
        Return Math.Pow(10, dBm / 10)
    End Function

    Friend Function MwToDbm(ByVal mW As Double) As Double
        Return 10 * Math.Log10(mW)
    End Function
End Module
