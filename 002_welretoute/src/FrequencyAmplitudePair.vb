''' <summary>
''' A serializable value pair that ties an amplitude to a frequency, with no units fixed.
''' </summary>
<Serializable()> _
Public Structure FrequencyAmplitudePair
    Public Frequency As Double
    Public Amplitude As Double
End Structure
