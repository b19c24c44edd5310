''' <summary>
''' A serializable sample that pairs an FSK deviation with its time stamp.
''' </summary>
<Serializable()> _
Public Structure FskTimePair
    Public TimeStamp As Double
    Public FskDeviation As Double
End Structure
