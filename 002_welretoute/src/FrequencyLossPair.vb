''' <summary>
''' A serializable value pair that ties a loss to a frequency, with no units fixed.
''' </summary>
<Serializable()> _
Public Structure FrequencyLossPair
    Public Frequency As Double
    Public Loss As Double
End Structure
