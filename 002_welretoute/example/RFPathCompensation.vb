Imports System.IO

Partial Module Program

    ''' <summary>
    ''' "example rfpc [reference] [path ...]": the host's RF path compensation with the simulated
    ''' instruments of data\Bench.xml (those of Simulation.xml under a name of their own: under the
    ''' simulation configuration's name nothing is written). It measures the given paths (RFPath
    ''' names, e.g. SG OUT_SA; "reference" also takes the results as the new references), writing
    ''' data\Calibration\rfpc_NN_path.xml, then starts again from those files and prints each path's
    ''' state and the OUT to analyzer loss at 2441 MHz that a test case reads. No operator sits at
    ''' the console: each dialog is printed and answered OK, a deviation Continue.
    ''' </summary>
    Private Function RunRFPathCompensation(ByVal args As String()) As Integer
        ConfigureHost()
        Directory.CreateDirectory(gsCalFilePath)
        guActiveInstrumentConfiguration = DirectCast(LoadConfigurationFromXml(gsInstrumentConfigurationPath & "Bench.xml", GetType(cInstrumentConfiguration)), cInstrumentConfiguration)

        Dim rfpc As New cRFPath_Compensation_Controller(True)
        Dim selected As Boolean = False
        For Each path As RFPath In [Enum].GetValues(GetType(RFPath))
            rfpc(path).Selected = args.Contains(path.ToString(), StringComparer.OrdinalIgnoreCase)
            selected = selected Or rfpc(path).Selected
        Next
        If selected Then
            AddHandler rfpc.RFPath_Compensation_Execution_Message, Sub(message As String, toReport As Boolean) Console.WriteLine(message)
            Using operatorAnswers As New Windows.Forms.Timer With {.Interval = 200}
                AddHandler operatorAnswers.Tick, AddressOf AnswerDialog
                operatorAnswers.Start()
                rfpc.Execute(args.Contains("reference", StringComparer.OrdinalIgnoreCase))
            End Using
        End If

        Dim again As New cRFPath_Compensation_Controller(True)
        For Each path As RFPath In [Enum].GetValues(GetType(RFPath))
            Console.WriteLine(again(path).Tag & ": " & again.RFPath_Error(path).ToString() & ", " & again.RFPath_Status(path).ToString())
        Next
        Try
            Console.WriteLine("OUT to analyzer loss at 2441 MHz: " & New SampleLETestCase().fnGetLoss_OUT_SA(again, 2441).ToString("0.00") & " dB")
        Catch ex As InstrumentsException
            Console.WriteLine("OUT to analyzer loss at 2441 MHz: none (OUT_SA not compensated)")
        End Try
        Return 0
    End Function

    Private mLastDialog As Form

    Private Sub AnswerDialog(ByVal sender As Object, ByVal e As EventArgs)
        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
        If dialog Is Nothing OrElse dialog Is mLastDialog Then Return
        mLastDialog = dialog
        Dim deviation As Boolean = TypeOf dialog Is cRFPath_Compensation_PopupDialog_Error
        Console.WriteLine("DIALOG: " & dialog.Text & " -> " & If(deviation, "Continue", "OK"))
        dialog.DialogResult = If(deviation, DialogResult.Ignore, DialogResult.OK)
    End Sub

End Module
