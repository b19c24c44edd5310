''' <summary>
''' How an OUT command's answer is used. Saved by member name in the OUT command files.
''' </summary>
Public Enum COMMAND_TYPE
    EXECUTION
    QUERY
    QUERYRESULTAPPENDED
    RESULTONLY
End Enum
