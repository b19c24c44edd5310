Imports System.Drawing

''' <summary>
''' Members return Boolean success, except Enable and GetCurrentFont. QuestionToUser returns the
''' user's answer through ByRef YesNo, separate from its success result.
''' </summary>
Public Interface IUserInterface

#Region "Enabled property"
    ''' <summary>
    ''' Enable
    ''' </summary>
    Property Enable() As Boolean

#End Region

#Region " Methods "
#Region " Common test case information functions "

#Region " Clip board paste function "
    ''' <summary>
    ''' Paste clip board
    ''' </summary>
    Function PasteClipBoard() As Boolean

#End Region

#Region " Log Functions "

    ''' <summary>
    ''' Add text to the log
    ''' </summary>
    Function AddTextToLog(ByVal TextToAdd As String) As Boolean
    ''' <summary>
    ''' SkipCarriageReturn appends text without ending the line, so several calls can build one
    ''' line.
    ''' </summary>
    Function AddTextToLog(ByVal TextToAdd As String, ByVal SkipCarriageReturn As Boolean) As Boolean

    ''' <summary>
    ''' Start a new log
    ''' </summary>
    Function StartNewLog() As Boolean

    ''' <summary>
    ''' Save the log
    ''' </summary>
    Function SaveLog(ByVal PromptForFileName As Boolean) As Boolean

    ''' <summary>
    ''' Open a log
    ''' </summary>
    Function OpenLog() As Boolean

    ''' <summary>
    ''' Clear the current log
    ''' </summary>
    Function ClearLog(ByVal AskToSave As Boolean) As Boolean

    ''' <summary>
    ''' Show user the message
    ''' </summary>
    Function ShowMessageToUser(ByVal MessageText As String, ByVal WaitToContinue As Boolean, ByVal AllowCancel As Boolean) As Boolean

    ''' <summary>
    ''' Close user message box
    ''' </summary>
    Function CloseMessagetoUser() As Boolean

    ''' <summary>
    ''' Ask a question to the user
    ''' </summary>
    Function QuestionToUser(ByVal Question As String, ByRef YesNo As Boolean) As Boolean

    ''' <summary>
    ''' Clear the details log page
    ''' </summary>
    Function ClearDetailedLog() As Boolean

    ''' <summary>
    ''' Add text to the details log page
    ''' </summary>
    Function AddToDetailedLog(ByVal TextToAdd As String) As Boolean


#End Region

#Region " Configuration Control "
    ''' <summary>
    ''' Font and Color come from System.Drawing, which is why this file imports it.
    ''' </summary>
    Function ChangeFont(ByVal f As Font, ByVal allText As Boolean) As Boolean

    Function ChangeForeColor(ByVal color As Color) As Boolean

    Function GetCurrentFont() As Font
#End Region

#End Region

#Region " Test Case Control "

#Region "Test Case Running Functions "
    ''' <summary>
    ''' Start a given test definition
    ''' </summary>
    Function StartTestMethod(ByVal TheTP As cTestDefinition, ByVal PromptForMissingParameters As Boolean) As Boolean
    ''' <summary>
    ''' Pause, resume and stop take no test definition. They act on the run begun by
    ''' StartTestMethod.
    ''' </summary>
    Function PauseTestMethod() As Boolean
    Function ResumeTestMethod() As Boolean
    Function StopTestMethod() As Boolean
    Function TestRunning() As Boolean

#End Region

#Region " Reporting Control "
    Function ShowReport() As Boolean

#End Region

#End Region

#End Region

End Interface
