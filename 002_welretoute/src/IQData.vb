''' <summary>
''' describes I and Q data for GFSK Modulation Measurement
''' </summary>
''' <remarks></remarks>
Public Structure IQData
    ''' <summary>
    ''' IQData is a Structure, so an assignment copies all three fields. Changing a copy leaves the
    ''' original unchanged.
    ''' </summary>
    Public I As Single
    Public Q As Single
    Public t As Single
End Structure
