''' <summary>
''' Types for RF path compensation: the named paths, and a serializable data point holding one
''' frequency with current, reference and previous values. Enums give the error, progress and status
''' of a compensation run.
''' </summary>
Public Enum RFPath
    SG = 0
    OUT_CABLE = 1
    BT = 2
    OUT_SA = 3
    OUT_BT_A = 4
    OUT_BT_B = 5
    SG_OUT = 6
    SG_LOW_DIRECT_OUT = 7
    SG_LOW_COMBINE_OUT = 8
    SG_HIGH_DIRECT_OUT = 9
    SG_HIGH_COMBINE_OUT = 10
End Enum

<Serializable()> _
Public Structure RFPath_Compensation_Data
    Public Frequency As Double
    Public Current As Double
    Public Reference As Double
    Public Previous As Double
End Structure

Public Enum RFPath_Compensation_Error
    OKAY = 0
    CAL_FILE_MISSING = 1
    DATA_NOT_TYPICAL = 2
    INVALID_DATA = 3
    INVALID_DEPENDENCY = 4
    WRITE_ERROR = 5
End Enum

Public Enum RFPath_Compensation_Progress
    IDLE = 0
    COMPLETED = 1
    RUNNING = 2
    PAUSED = 3
    ABORTED = 4
    ERRORED = 5
    DEVIATION_LIMIT = 6
End Enum

Public Enum RFPath_Compensation_Status
    CURRENT = 0
    EXPIRED = 1
    EXPIRING = 2
    EXPIRED_DEPENDENCY = 3
End Enum
