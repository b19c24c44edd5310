''' <summary>
''' Shows the connection picture and the instructions of one RF path before it is measured.
''' ShowDialog returns OK to go on and Cancel to abort (also when closed with "X" or ALT+F4).
''' </summary>
Public Class cRFPath_Compensation_Dialog1

    Public Sub New(ByVal picturePath As String, ByVal instructions As String, ByVal title As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' A missing picture leaves the box empty; the instructions still say what to connect.
        If IO.File.Exists(picturePath) Then
            PictureBox1.Image = Image.FromFile(picturePath)
        End If
        Label1.Text = instructions
        Me.Text = title

    End Sub
End Class
