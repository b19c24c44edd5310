''' <summary>
''' Serializable set of six LE test command codes, numbered 0 to 5.
''' </summary>
<Serializable()>
Public Enum LECOMMANDCODE
    LE_RESET = 0
    LE_RCVTEST = 1
    LE_TRMTEST = 2
    LE_TESTEND = 3
    LE_RCVTEST_2M = 4
    LE_TRMTEST_2M = 5
End Enum
