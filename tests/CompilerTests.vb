Imports System.IO
Imports DTISlib

''' <summary>
''' Each test drives the compiler with one answer string, where "|" ends an answer; the settings
''' test shows the mapping: answers 2, 0 and 25 come back as FowardsBackwards, PlayOnce and 25
''' frames per second.
''' </summary>
Public Class CompilerTests
    ''' <summary>Runs the built compiler as its users do, with the answers on standard input.</summary>
    Private Function Run(ByVal answers As String) As String
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DTIScompiler.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """")
        psi.UseShellExecute = False
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        Using p = Process.Start(psi)
            p.StandardInput.Write(answers.Replace("|", vbLf))
            ' Closing input lets the program see the end of its answers instead of waiting for
            ' more that never come.
            p.StandardInput.Close()
            ' Output is read to the end before WaitForExit so a full output pipe cannot stall the
            ' child while the test waits for it.
            Dim output = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(30000))
            Return output
        End Using
    End Function

    ''' <summary>
    ''' Frame i is a 5x5 PNG named f00, f01 and so on with green i*20, so n = 3 gives greens 0, 20
    ''' and 40, and the two-digit names keep name order equal to number order.
    ''' </summary>
    Private Function PngFolder(Optional ByVal n As Integer = 3) As String
        Dim d = Path.GetDirectoryName(TempPath("x"))
        For i = 0 To n - 1
            Solid(5, 5, Color.FromArgb(255, 0, i * 20, 0)).Save(Path.Combine(d, "f" & i.ToString("00") & ".png"), Imaging.ImageFormat.Png)
        Next
        Return d
    End Function

    <Fact>
    Sub PacksAFolderWithTheChosenSettings()
        Dim output = TempPath("o.dtis")
        Dim text = Run("|" & output & "|" & PngFolder() & "|2|0|25|||")
        Assert.Contains("DTIS image sequence created sucessfully.", text)
        Dim s As New Sequence(output)
        Assert.Equal(Sequence.ilooptype.FowardsBackwards, s.LoopDirection)
        Assert.Equal(Sequence.ilooptype2.PlayOnce, s.LoopFrequency)
        Assert.Equal(25L, s.FramesPerSecond)
        Assert.Equal(3, s.Frames.Count)
    End Sub

    <Fact>
    Sub PacksTheFramesInFileNameOrder()
        Dim folder = PngFolder(10)
        Dim listed = Directory.GetFiles(folder)
        ' Precondition: the directory listing must not already be sorted, or the check below could
        ' pass for a compiler that kept listing order.
        Assert.NotEqual(listed.OrderBy(Function(f) f), listed)
        Dim output = TempPath("n.dtis")
        Run("|" & output & "|" & folder & "|0|1|10|||")
        Dim s As New Sequence(output)
        Assert.Equal(Enumerable.Range(0, 10).Select(Function(i) i * 20), s.Frames.Cast(Of Bitmap).Select(Function(b) CInt(b.GetPixel(0, 0).G)))
    End Sub

    <Fact>
    Sub CancelWritesNothing()
        Dim output = TempPath("c.dtis")
        Run("|" & output & "|" & PngFolder() & "|0|1|10|c|")
        Assert.False(File.Exists(output))
    End Sub

    <Fact>
    Sub MissingFolderPrintsTheErrorAndStartsAgain()
        Dim output = TempPath("m.dtis")
        Dim missing = Path.Combine(Path.GetDirectoryName(output), "none")
        Dim text = Run("|" & output & "|" & missing & "||" & output & "|" & PngFolder() & "|0|1|10|||")
        ' Searching from index 1 passes over a greeting at the very start, so firstRound is
        ' everything before the second round's greeting.
        Dim firstRound = text.Substring(0, text.IndexOf("Welcome", 1))
        Assert.Contains("none", firstRound)
        Assert.DoesNotContain("Loading", firstRound)
        Assert.True(File.Exists(output))
    End Sub
End Class
