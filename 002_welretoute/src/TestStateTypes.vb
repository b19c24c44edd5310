''' <summary>
''' Enums for test execution: send results, the reason a test stopped, the running state, OUT
''' operation outcomes, the eState used by ITestCase, and the skip group that ITestCase.TestGroup
''' reports.
''' </summary>
Public Enum SEND_RESULT
    OK = 0
    ERROR_COMPORT = 1
    ERROR_INPUT = 2
    ERROR_RETURN = 3
    ERROR_TIMEOUT = 4
    ERROR_UNKNOWN = 5
    ERROR_USB = 6
End Enum

Public Enum StopReason As Byte
    srCOMPLETED_NORMALLY = 0
    srABORTED_BY_USER = 1
    srABORTED_DUE_TO_ERROR = 2
End Enum

Public Enum TestRunningState As Byte
    trsSTOPPED = 0
    trsRUNNING = 1
    trsPAUSED = 2
End Enum

Public Enum eOUTOPERATIONRESULT
    OPERATION_SKIP = 0
    OPERATION_FAIL = 1
    OPERATION_TIMEOUT = 2
    OPERATION_SUCCESS = 3
End Enum

Public Enum eState As Byte
    UNKNOWN = 0
    STOPPED = 1
    PAUSED = 2
    RUNNING = 3
End Enum

Public Enum eTestGroupType As Byte
    UN_SKIPABLE = 0
    SKIP_WITHIN_TESTNAME = 1
    SKIP_WITHIN_GROUPA = 2
    SKIP_WITHIN_GROUPB = 3
    SKIP_WITHIN_GROUPC = 4
    UNKNOW_GROUP = 5
End Enum
