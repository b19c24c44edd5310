Imports System.IO
Imports System.Text

''' <summary>
''' The host's user interface on the console: report lines go to standard output, detail lines to
''' standard error, and both are kept so that SaveLog can write them to the report folder. The
''' run control members act on the test case the host attached (TestCase).
''' </summary>
Public Class ConsoleUserInterface
    Implements IUserInterface

    Private ReadOnly m_reportFolder As String
    Private ReadOnly m_report As New StringBuilder
    Private ReadOnly m_detail As New StringBuilder
    Private m_reportFile As String
    Private m_font As Font = SystemFonts.DefaultFont
    Private m_color As Color = Color.Black
    Private m_chartCount As Integer = 0

    ''' <summary>
    ''' The test case that StartTestMethod, PauseTestMethod, ResumeTestMethod and StopTestMethod
    ''' act on.
    ''' </summary>
    Public Property TestCase As ITestCase

    Public Sub New(ByVal reportFolder As String)
        m_reportFolder = reportFolder
        Directory.CreateDirectory(reportFolder)
        StartNewLog()
    End Sub

    ''' <summary>
    ''' The file the report was last saved to; the detail log goes beside it.
    ''' </summary>
    Public ReadOnly Property ReportFile As String
        Get
            Return m_reportFile
        End Get
    End Property

    Public Property Enable As Boolean = True Implements IUserInterface.Enable

#Region "Log"
    ''' <summary>
    ''' Saves the image on the clipboard (the chart that TestChartCopyToClipboard copied) as a PNG
    ''' beside the report and names it in the report. Mono's X11 clipboard hands back no image,
    ''' not even one this process put there; then the chart of gfChartCopy is drawn instead.
    ''' </summary>
    Public Function PasteClipBoard() As Boolean Implements IUserInterface.PasteClipBoard
        Dim image As Image = If(Clipboard.ContainsImage(), Clipboard.GetImage(), Nothing)
        If image Is Nothing AndAlso gfChartCopy IsNot Nothing Then
            Dim chart As Control = gfChartCopy.Controls("C1Chart1")
            image = New Bitmap(chart.Width, chart.Height)
            chart.DrawToBitmap(image, New Rectangle(Point.Empty, image.Size))
        End If
        If image Is Nothing Then Return False
        m_chartCount += 1
        Dim file As String = Path.ChangeExtension(m_reportFile, Nothing) & "_Chart" & m_chartCount & ".png"
        Using stream As FileStream = System.IO.File.Create(file)   ' a stream, so that MONO_IOMAP maps the path
            image.Save(stream, Imaging.ImageFormat.Png)
        End Using
        Return AddTextToLog("[Chart: " & file & "]")
    End Function

    Public Function AddTextToLog(ByVal TextToAdd As String) As Boolean Implements IUserInterface.AddTextToLog
        Return AddTextToLog(TextToAdd, False)
    End Function

    Public Function AddTextToLog(ByVal TextToAdd As String, ByVal SkipCarriageReturn As Boolean) As Boolean Implements IUserInterface.AddTextToLog
        ' A lone CR ends a line, as in the text box of a windowed host.
        TextToAdd = Text.RegularExpressions.Regex.Replace(TextToAdd, "\r(?!\n)", Environment.NewLine)
        SyncLock m_report
            If Not SkipCarriageReturn Then TextToAdd &= Environment.NewLine
            Console.Write(TextToAdd)
            m_report.Append(TextToAdd)
        End SyncLock
        Return True
    End Function

    Public Function StartNewLog() As Boolean Implements IUserInterface.StartNewLog
        SyncLock m_report
            m_report.Clear()
            m_detail.Clear()
            m_reportFile = Path.Combine(m_reportFolder, "Report_" & Now.ToString("yyyyMMdd_HHmmss") & ".txt")
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Writes the report to ReportFile and the detail log beside it (…_Detail.txt). There is no
    ''' file dialog on the console, so PromptForFileName is not asked.
    ''' </summary>
    Public Function SaveLog(ByVal PromptForFileName As Boolean) As Boolean Implements IUserInterface.SaveLog
        SyncLock m_report
            File.WriteAllText(m_reportFile, m_report.ToString())
            File.WriteAllText(Path.ChangeExtension(m_reportFile, Nothing) & "_Detail.txt", m_detail.ToString())
        End SyncLock
        Return True
    End Function

    Public Function OpenLog() As Boolean Implements IUserInterface.OpenLog
        If Not File.Exists(m_reportFile) Then Return False
        Console.Write(File.ReadAllText(m_reportFile))
        Return True
    End Function

    Public Function ClearLog(ByVal AskToSave As Boolean) As Boolean Implements IUserInterface.ClearLog
        If AskToSave Then SaveLog(False)
        SyncLock m_report
            m_report.Clear()
        End SyncLock
        Return True
    End Function

    Public Function ShowMessageToUser(ByVal MessageText As String, ByVal WaitToContinue As Boolean, ByVal AllowCancel As Boolean) As Boolean Implements IUserInterface.ShowMessageToUser
        Console.WriteLine("MESSAGE: " & MessageText)
        Return True
    End Function

    Public Function CloseMessagetoUser() As Boolean Implements IUserInterface.CloseMessagetoUser
        Return True
    End Function

    ''' <summary>
    ''' The console host runs unattended: it shows the question and answers Yes.
    ''' </summary>
    Public Function QuestionToUser(ByVal Question As String, ByRef YesNo As Boolean) As Boolean Implements IUserInterface.QuestionToUser
        Console.WriteLine("QUESTION: " & Question & " -> Yes")
        YesNo = True
        Return True
    End Function

    Public Function ClearDetailedLog() As Boolean Implements IUserInterface.ClearDetailedLog
        SyncLock m_report
            m_detail.Clear()
        End SyncLock
        Return True
    End Function

    Public Function AddToDetailedLog(ByVal TextToAdd As String) As Boolean Implements IUserInterface.AddToDetailedLog
        Dim line As String = Now.ToString("HH:mm:ss.fff") & " " & TextToAdd
        SyncLock m_report
            Console.Error.WriteLine("detail: " & line)
            m_detail.AppendLine(line)
        End SyncLock
        Return True
    End Function
#End Region

#Region "Configuration"
    ''' <summary>
    ''' The console keeps one font and colour; they are only remembered.
    ''' </summary>
    Public Function ChangeFont(ByVal f As Font, ByVal allText As Boolean) As Boolean Implements IUserInterface.ChangeFont
        m_font = f
        Return True
    End Function

    Public Function ChangeForeColor(ByVal color As Color) As Boolean Implements IUserInterface.ChangeForeColor
        m_color = color
        Return True
    End Function

    Public Function GetCurrentFont() As Font Implements IUserInterface.GetCurrentFont
        Return m_font
    End Function
#End Region

#Region "Test case control"
    Public Function StartTestMethod(ByVal TheTP As cTestDefinition, ByVal PromptForMissingParameters As Boolean) As Boolean Implements IUserInterface.StartTestMethod
        If TestCase Is Nothing OrElse TestRunning() Then Return False
        TestCase.TestDefinition = TheTP
        TestCase.RunTestCase()
        Return True
    End Function

    Public Function PauseTestMethod() As Boolean Implements IUserInterface.PauseTestMethod
        If TestCase Is Nothing OrElse TestCase.CurrentState <> eState.RUNNING Then Return False
        TestCase.PauseTestCase()
        Return True
    End Function

    Public Function ResumeTestMethod() As Boolean Implements IUserInterface.ResumeTestMethod
        If TestCase Is Nothing OrElse TestCase.CurrentState <> eState.PAUSED Then Return False
        TestCase.ResumeTestCase()
        Return True
    End Function

    ''' <summary>
    ''' A paused run is resumed first, as a suspended thread cannot be aborted.
    ''' </summary>
    Public Function StopTestMethod() As Boolean Implements IUserInterface.StopTestMethod
        If Not TestRunning() Then Return False
        If TestCase.CurrentState = eState.PAUSED Then TestCase.ResumeTestCase()
        TestCase.AbortTestCase()
        Return True
    End Function

    Public Function TestRunning() As Boolean Implements IUserInterface.TestRunning
        Return TestCase IsNot Nothing AndAlso (TestCase.CurrentState = eState.RUNNING OrElse TestCase.CurrentState = eState.PAUSED)
    End Function

    Public Function ShowReport() As Boolean Implements IUserInterface.ShowReport
        SyncLock m_report
            Console.Write(m_report.ToString())
        End SyncLock
        Return True
    End Function
#End Region

End Class
