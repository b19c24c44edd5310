''' <summary>
''' A serializable value pair that ties a gain to a frequency, with no units fixed.
''' </summary>
<Serializable()> _
Public Structure FrequencyGainPair
    Public Frequency As Double
    Public Gain As Double
End Structure
