Imports System.Windows.Forms

''' <summary>
''' Closes with OK each modal window (dialog, message box) that any thread shows while it lives,
''' and lists it as "type: title". (DialogAnswers answers only the windows of its own thread.)
''' </summary>
Friend Class ModalCloser
    Implements IDisposable
    Public ReadOnly Closed As New List(Of String)
    Private ReadOnly mSeen As New HashSet(Of Form)
    Private ReadOnly mTimer As Threading.Timer

    Public Sub New()
        mTimer = New Threading.Timer(AddressOf CloseModals, Nothing, 50, 50)
    End Sub

    Private Sub CloseModals(ByVal state As Object)
        Dim forms As Form()
        Try
            forms = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.IsHandleCreated).ToArray()
        Catch ex As InvalidOperationException   ' the list changed while it was read: next time
            Return
        End Try
        SyncLock mSeen
            For Each form In forms.Where(Function(f) mSeen.Add(f))
                Closed.Add(form.GetType().Name & ": " & form.Text)
                form.BeginInvoke(Sub() form.DialogResult = DialogResult.OK)
            Next
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class
