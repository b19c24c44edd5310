' Defines what each test case exposes to the runner: run, abort, pause and resume control,
' descriptive and configuration properties, the Parameter list it accepts, and its verdict and
' error text. State is held as eState values. CurrentState is writable while PreviousState is
' read-only, and StateChange carries the new state. Log text leaves through the ReportLogEntry and
' DetailLogEntry events, and UserInterface holds the IUserInterface the case uses.
Imports System.Drawing


Public Interface ITestCase

#Region " Public Events "
    Event StateChange(ByVal NewState As eState)
    Event ErrorOccurred(ByVal ErrorDescription As String)
    Event ReportLogEntry(ByVal LogEntry As String)
    Event DetailLogEntry(ByVal LogEntry As String)
#End Region

#Region " Functions "
    Function GetCustomParameterLabel(ByVal Index As Integer) As String
    Function GetCustomParameterStrings(ByVal Index As Integer) As String()
    Function GetCustomParameterValue(ByVal Index As Integer, ByVal Value As Integer) As String
#End Region

#Region " Subs "

    Sub RunTestCase()

    Sub AbortTestCase()

    Sub PauseTestCase()

    Sub ResumeTestCase()

#End Region

#Region " Public Interface Properties "
    Property TestCaseName() As String

    Property TestCaseDescription() As String

    Property TestCaseVersion() As String

    Property TestDefinition() As cTestDefinition

    Property InstrumentConfiguration() As cInstrumentConfiguration

    Property TestCaseFileName() As String

    Property UserInterface() As IUserInterface

    Property TestCaseVerdict() As bt_edr_base.Verdict

    Property TestCaseError() As String

    ReadOnly Property PreviousState() As eState

    Property CurrentState() As eState

    ReadOnly Property ParameterList() As Parameter()

    ReadOnly Property CustomParameterTypes() As String()

    ReadOnly Property TestGroup() As eTestGroupType

#End Region

End Interface
