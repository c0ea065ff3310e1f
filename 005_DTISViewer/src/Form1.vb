''' <summary>
''' Plays a frame sequence loaded from a user-chosen file and lets the user pause, resume and step
''' through it. Choosing a file creates a DTISlib.Sequence and starts it. Each FrameChanged event
''' forces Panel1 to repaint, and its paint handler draws the sequence's current frame. Pausing
''' enables the two stepping buttons and starting disables them again. The playback handlers swallow
''' every exception, so using them before any file is opened has no visible effect.
''' </summary>
Public Class Form1
    Private img1 As System.Drawing.Bitmap = Nothing
    WithEvents sequence As DTISlib.Sequence

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MsgBox("Note: this viewer utility has a known flickering bug which is due to the unstable nature of the .NET Framework's control library. You will not experience such flickering when you load DTIS animations into PelroRo.", MsgBoxStyle.Information, "Welcome")
        Show()
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Try
            ' Before any file is opened, sequence is Nothing, so this throws and the catch leaves
            ' the panel blank white. Frames are drawn at a fixed (100, 100) offset.
            e.Graphics.DrawImage(sequence.CurrentFrame, New Point(100, 100))
        Catch ex As Exception

        End Try

    End Sub

    Private Sub sequence_FrameChanged(ByVal Position As Integer) Handles sequence.FrameChanged
        ' Refresh invalidates and repaints the panel at once, so each frame change is drawn before
        ' this handler returns.
        Panel1.Refresh()

    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        OpenFileDialog1.ShowDialog()
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' Assigning to the WithEvents field moves the FrameChanged handler to the new sequence.
        sequence = New DTISlib.Sequence(OpenFileDialog1.FileName)
        sequence.Start()
    End Sub


    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Try
            sequence.Pause()

            ' Frame stepping is offered only after a pause; if Pause throws, these lines are
            ' skipped and the buttons keep their state.
            ToolStripButton4.Enabled = True
            ToolStripButton5.Enabled = True


        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Try
            sequence.Start()


            ' Stepping buttons are turned off again while the sequence plays.
            ToolStripButton4.Enabled = False
            ToolStripButton5.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        Try
            sequence.NextFrame()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        Try
            sequence.PreviousFrame()
        Catch ex As Exception

        End Try
    End Sub
End Class
