Imports System.IO
Imports DTISlib

Public Class ViewerTests
    <Fact>
    Sub StartShowsTheWelcomeNoteThenTheWindow()
        Dim note As String = Nothing
        ' The welcome box is answered before Form1 exists. Its text is read in the callback and
        ' checked after Show returns.
        AnswerModal(Function(box)
                        note = box.Text
                        box.Close()
                        Return True
                    End Function)
        Dim f As New DTIS_Viewer.Form1
        f.Show()
        Assert.Equal("Welcome", note)
        Assert.True(f.Visible)
        Assert.Equal("DTIS Viewer", f.Text)
        f.Close()
    End Sub

    <Fact>
    Sub OpensAFileAndPlaysIt()
        Dim p = SavedSequence(3, 50)

        AnswerModal(AddressOf Dismiss)
        Dim f As New DTIS_Viewer.Form1
        f.Show()
        Dim paints = 0
        AddHandler f.Panel1.Paint, Sub() paints += 1
        f.OpenFileDialog1.FileName = p
        ' Raising OnFileOk with FileName set opens the file as the dialog's OK would.
        Raise(f.OpenFileDialog1, "OnFileOk", New ComponentModel.CancelEventArgs)
        Dim seq As Sequence = Member(f, "sequence")
        Assert.True(Pump(Function() seq.Position = 2 AndAlso paints >= 2))

        ' ToolStripButton3 holds the position and enables the step buttons. From 0, button 4 moves
        ' to 1 and button 5 back to 0.
        f.ToolStripButton3.PerformClick()
        Assert.True(f.ToolStripButton4.Enabled And f.ToolStripButton5.Enabled)
        Dim at = seq.Position
        Pump(Function() False, 150)
        Assert.Equal(at, seq.Position)
        seq.Position = 0
        f.ToolStripButton4.PerformClick()
        Assert.Equal(1, seq.Position)
        f.ToolStripButton5.PerformClick()
        Assert.Equal(0, seq.Position)

        ' ToolStripButton2 disables the step buttons and moves the position again until Pause.
        f.ToolStripButton2.PerformClick()
        Assert.False(f.ToolStripButton4.Enabled Or f.ToolStripButton5.Enabled)
        Assert.True(Pump(Function() seq.Position <> 0))
        seq.Pause()
        f.Close()
    End Sub
End Class
