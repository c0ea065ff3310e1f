Imports System.IO
Imports PelroRo
Imports PelroRoDesigner

''' <summary>
''' Starts the real designer as its own process and watches its windows through xdotool searches,
''' with BROWSER pointing at a script so the page it opens can be read back from a file.
''' </summary>
Public Class DesignerStartTests
    ''' <summary>
    ''' Returns the tool's trimmed standard output; for a search this is one window id per line, or
    ''' empty when nothing matches.
    ''' </summary>
    Private Function Xdo(ByVal args As String) As String
        Dim psi As New ProcessStartInfo("xdotool", args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Using p = Process.Start(psi)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    <Fact>
    Sub LicenceCheckRefusesTheKeyOpensTheSupportPageAndEndsTheProgram()
        ' With no desktop, xdg-open hands a web address to the program named in BROWSER.
        Dim opened = TempPath("opened.txt"), browser = TempPath("browser.sh")
        ' The script given as browser writes its first argument into the opened file.
        File.WriteAllText(browser, "#!/bin/sh" & vbLf & "echo ""$1"" > '" & opened & "'" & vbLf)
        Process.Start("chmod", "+x " & browser).WaitForExit()
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PelroRoDesigner.exe") & """")
        psi.UseShellExecute = False
        psi.EnvironmentVariables("BROWSER") = browser
        Using p = Process.Start(psi)
            Dim box = ""
            Assert.True(Pump(Function()
                                 box = Xdo("search --onlyvisible --name ""LICENSE ERROR""")
                                 Return box <> ""
                             End Function, 30000))
            ' Clicks a fixed point, 272 by 138, inside the first matching window; if the box's
            ' layout changes, this point must move with it.
            Xdo("mousemove --window " & box.Split(CChar(vbLf))(0) & " 272 138 click 1")
            Dim designerShown = False
            ' Polls until the process exits, remembering whether a window titled exactly Designer
            ' was ever visible on the way.
            Assert.True(Pump(Function()
                                 designerShown = designerShown Or Xdo("search --onlyvisible --name ""^Designer$""") <> ""
                                 Return p.HasExited
                             End Function, 30000))
            Assert.False(designerShown)
            Assert.True(Pump(Function() File.Exists(opened), 10000))
            Assert.Equal("http://www.vendor.example/support", File.ReadAllText(opened).Trim())
        End Using
    End Sub
End Class

''' <summary>
''' The designer's tools, from behind the licence check: the program's own Form1 without its Load
''' handler, driven through its buttons, boxes and menu, with the dialogs answered here.
''' </summary>
Public Class DesignerToolTests
    ''' <summary>
    ''' The designer under test, set by Canvas and read by every other helper.
    ''' </summary>
    Private f As Form1

    ''' <summary>
    ''' Types text into the box's first TextBox, or else into its editable drop-down ComboBox, then
    ''' clicks the button with the given caption; returning True tells AnswerModal to stop.
    ''' </summary>
    Private Function Reply(ByVal box As Form, ByVal button As String, Optional ByVal text As String = Nothing) As Boolean
        If text IsNot Nothing Then
            Dim field As Control = box.Controls.OfType(Of TextBox).FirstOrDefault
            If field Is Nothing Then field = box.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            field.Text = text
        End If
        box.Controls.OfType(Of Button).First(Function(b) b.Text = button).PerformClick()
        Return True
    End Function

    Private Function Png(ByVal w As Integer, ByVal h As Integer, ByVal c As Color) As String
        Dim p = TempPath("p.png")
        Solid(w, h, c).Save(p, Imaging.ImageFormat.Png)
        Return p
    End Function

    ''' <summary>Starts the designer past Form1_Load and loads a canvas through the BlendForm button.</summary>
    Private Function Canvas() As BlendForm
        f = PelroRoDesigner.My.Forms.Form1
        ' A delegate bound to f for Form1_Load compares equal to the one the form registered, so
        ' RemoveHandler detaches it before Show can raise Load.
        RemoveHandler f.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), f, "Form1_Load"), EventHandler)
        f.Location = New Point(20, 20)
        f.Show()
        Dim p = Png(120, 90, Color.Blue)
        ' The answer timer must be running before the click, since PerformClick returns only after
        ' the modal box it opens has closed.
        AnswerModal(Function(box) Reply(box, "Open", p))
        f.Button1.PerformClick()
        ' The canvas is read by reflection from the form's member frm.
        Return Member(f, "frm")
    End Function

    Private Function MakeGlyph() As EnumeratedBlendControl
        Dim p = Png(10, 8, Color.Red)
        AnswerModal(Function(box) Reply(box, "Open", p))
        f.Button2.PerformClick()
        ' Each make button leaves its new element selected, so selectedobject is the element just
        ' made.
        Return f.selectedobject
    End Function

    Private Function MakeLabel(ByVal text As String) As ELabel
        AnswerModal(Function(box) Reply(box, "OK", text))
        f.Button3.PerformClick()
        Return f.selectedobject
    End Function

    Private Function MakeRect() As EnumeratedControlHost
        f.Button4.PerformClick()
        Return f.selectedobject
    End Function

    Private Function Fields() As String
        ' Order is X, Y, width, height: a 10x8 glyph at 10,10 reads "10,10,10,8".
        Return String.Join(",", f.TextBox1.Text, f.TextBox2.Text, f.TextBox4.Text, f.TextBox3.Text)
    End Function

    <Fact>
    Sub BlendFormButtonMakesThePngTheCanvas()
        Dim frm = Canvas()
        Assert.Equal(New Size(120, 90), frm.LastBitmap.Size)
        Assert.True(Control.FromHandle(frm.HWnd).Visible)
        ' The canvas opens 220 pixels right of the designer, level with its top.
        Assert.Equal(New Point(f.Location.X + 220, f.Location.Y), frm.Location)
        Assert.True(f.Button2.Enabled And f.Button3.Enabled And f.Button4.Enabled And f.ComboBox1.Enabled)
        f.Close()
    End Sub

    <Fact>
    Sub EachMakeButtonPlacesListsAndSelectsItsElement()
        Dim frm = Canvas()
        Dim glyph = MakeGlyph()
        Dim label = MakeLabel("Hello")
        Dim rect = MakeRect()
        For Each e As Object In {glyph, label, rect}
            Assert.Equal(New Point(10, 10), e.Location)
            Assert.Contains(e, f.ComboBox1.Items.Cast(Of Object))
            Assert.Contains(e, frm.Children.Cast(Of Object))
        Next
        ' A label is listed as "Label." followed by its text.
        Assert.Equal("Label.Hello", label.ToString)
        Assert.True(label.UseSquareRegion)
        Assert.Same(rect, f.ComboBox1.SelectedItem)
        Assert.Equal("10,10," & rect.Size.Width & "," & rect.Size.Height, Fields())
        f.Close()
    End Sub

    <Fact>
    Sub SelectingFillsTheFieldsAndEditingThemMovesOrResizes()
        Canvas()
        Dim glyph = MakeGlyph()
        Dim rect = MakeRect()
        f.ComboBox1.SelectedItem = glyph
        Assert.Same(glyph, f.selectedobject)
        Assert.Equal("10,10,10,8", Fields())
        ' Each field edit applies at once; a value that is not a number, such as "x", leaves the
        ' element where it was.
        f.TextBox1.Text = "30"
        f.TextBox2.Text = "25"
        Assert.Equal(New Point(30, 25), glyph.Location)
        f.TextBox1.Text = "x"
        Assert.Equal(New Point(30, 25), glyph.Location)
        f.TextBox4.Text = "60"
        f.TextBox3.Text = "50"
        Assert.Equal(New Size(60, 50), glyph.Size)

        ' Changing the selection retargets the fields without writing their old values into the
        ' glyph.
        f.ComboBox1.SelectedItem = rect
        Assert.Equal(New Point(30, 25), glyph.Location)
        f.TextBox4.Text = "44"
        f.TextBox3.Text = "33"
        Assert.Equal(New Size(44, 33), rect.Size)

        ' A locked element still shows its values but disables all four fields; the private lock
        ' menu handler, called by reflection, unlocks it and enables them again.
        glyph.locked = True
        f.ComboBox1.SelectedItem = glyph
        Assert.Equal("30,25,60,50", Fields())
        Assert.False(f.TextBox1.Enabled Or f.TextBox2.Enabled Or f.TextBox3.Enabled Or f.TextBox4.Enabled)
        GetType(Form1).GetMethod("LockUnlockToolStripMenuItem_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Nothing, EventArgs.Empty})
        Assert.False(glyph.locked)
        Assert.True(f.TextBox1.Enabled And f.TextBox2.Enabled And f.TextBox3.Enabled And f.TextBox4.Enabled)
        f.Close()
    End Sub

    ''' <summary>Holds an arrow button down until a timer lets it go.</summary>
    Private Sub Hold(ByVal arrow As Button, ByVal ms As Integer)
        ' The timer is started before the press is raised so its release can arrive during any
        ' message loop the press handler runs.
        Dim t As New Timer With {.Interval = ms}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Raise(arrow, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                           End Sub
        t.Start()
        Raise(arrow, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
    End Sub

    <Fact>
    Sub FineTuneArrowsStepByTheMode()
        Canvas()
        Dim rect = MakeRect()
        Dim size = rect.Size
        ' Mode 0 moves one pixel per press: Button6 up, Button7 right, Button8 down, Button5 left,
        ' so the four presses end back at 10,10.
        f.ComboBox2.SelectedIndex = 0
        Hold(f.Button6, 20)
        Assert.Equal(New Point(10, 9), rect.Location)
        Hold(f.Button7, 20)
        Assert.Equal(New Point(11, 9), rect.Location)
        Hold(f.Button8, 20)
        Hold(f.Button5, 20)
        Assert.Equal(New Point(10, 10), rect.Location)
        ' Mode 1 resizes: Button7 adds a pixel of width and Button8 takes one of height, while
        ' holding Button6 for 600 ms keeps adding height.
        f.ComboBox2.SelectedIndex = 1
        Hold(f.Button7, 20)
        Hold(f.Button8, 20)
        Assert.Equal(New Size(size.Width + 1, size.Height - 1), rect.Size)
        Hold(f.Button6, 600)
        Assert.True(rect.Size.Height > size.Height + 1)
        ' A new 10x8 glyph grows to 11x9 from one press each of Button7 and Button6.
        Dim glyph = MakeGlyph()
        Hold(f.Button7, 20)
        Hold(f.Button6, 20)
        Assert.Equal(New Size(11, 9), glyph.Size)
        f.Close()
    End Sub

    <Fact>
    Sub ElementsFollowTheMouseWhileHeld()
        Canvas()
        Dim glyph = MakeGlyph()
        Dim rect = MakeRect()
        ' The cursor is parked at 400,400 and the test waits until the system reports it there, so
        ' the drag starts from a known point.
        Cursor.Position = New Point(400, 400)
        Pump(Function() Cursor.Position = New Point(400, 400), 500)
        Dim hits As Control() = {Control.FromHandle(CType(glyph.BaseHWnd, IntPtr)), Control.FromHandle(rect.HWnd)}
        Dim elements As Object() = {glyph, rect}
        For i = 0 To 1
            Raise(hits(i), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            ' Moving by 15+i across and 7 down must carry the element from 10,10 to 25+i,17.
            Cursor.Position = New Point(415 + i, 407)
            Dim element = elements(i), target = New Point(25 + i, 17)
            Assert.True(Pump(Function() element.Location = target))
            Raise(hits(i), "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            Assert.Same(elements(i), f.selectedobject)
            ' The cursor goes back with no button held, so the released element must not follow
            ' it.
            Cursor.Position = New Point(400, 400)
            Pump(Function() False, 50)
        Next
        Assert.Equal(New Point(25, 17), glyph.Location)
        f.Close()
    End Sub

    <Fact>
    Sub ContextMenuCommandsChangeTheSelection()
        Canvas()
        ' No answering timer is set here, so with only a canvas each command must return without
        ' opening a modal box.
        For Each item In {f.BringForwardToolStripMenuItem, f.SendBackwardToolStripMenuItem, f.BringToFrontToolStripMenuItem, f.SendToBackToolStripMenuItem, f.SetOpacityToolStripMenuItem, f.SetBackColorToolStripMenuItem}
            item.PerformClick()
        Next
        Dim label = MakeLabel("Hi")
        Dim seen As New List(Of String)
        AddHandler label.BroughtForward, Sub() seen.Add("forward")
        AddHandler label.SentBackward, Sub() seen.Add("backward")
        AddHandler label.BroughtToFront, Sub() seen.Add("front")
        AddHandler label.SentToBack, Sub() seen.Add("back")
        ' Each z-order command raises its own event once, in menu order.
        For Each item In {f.BringForwardToolStripMenuItem, f.SendBackwardToolStripMenuItem, f.BringToFrontToolStripMenuItem, f.SendToBackToolStripMenuItem}
            item.PerformClick()
        Next
        Assert.Equal("forward backward front back", String.Join(" ", seen))

        AnswerModal(Function(box) Reply(box, "OK", "0.5"))
        f.SetOpacityToolStripMenuItem.PerformClick()
        Assert.Equal(0.5, label.Opacity)
        AnswerModal(Function(box) Reply(box, "OK", "Changed"))
        f.SetTextToolStripMenuItem.PerformClick()
        Assert.Equal("Changed", label.Text)
        AnswerModal(Function(box)
                        ' The font box's size list is found as the list box holding "20".
                        Dim sizes = box.Controls.OfType(Of ListBox).First(Function(l) l.FindStringExact("20") >= 0)
                        sizes.SelectedIndex = sizes.FindStringExact("20")
                        Return Reply(box, "OK")
                    End Function)
        f.SetFontToolStripMenuItem.PerformClick()
        Assert.Equal(20, label.Font.Size)
        ' The colour dialog starts at ColorDialog1's colour, so answering OK gives red.
        f.ColorDialog1.Color = Color.Red
        AnswerModal(Function(box) Reply(box, "OK"))
        f.SetTextColorToolStripMenuItem.PerformClick()
        Assert.Equal(Color.Red.ToArgb, label.TextColor.ToArgb)

        Dim rect = MakeRect()
        ' The text box gets "x" but the answer returns False, so the timer keeps going and closes
        ' the next box that opens; the command must survive the bad value and leave opacity at
        ' 0.99.
        Dim answers = AnswerModal(Function(box)
                                      If box.Controls.OfType(Of TextBox).Any Then Return Not Reply(box, "OK", "x")
                                      Return Dismiss(box)
                                  End Function)
        Dim err = Record.Exception(Sub() f.SetOpacityToolStripMenuItem.PerformClick())
        answers.Stop()
        Assert.Null(err)
        Assert.Equal(0.99, rect.Opacity, 2)
        AnswerModal(Function(box)
                        ' Presses and clicks child 5 of the dialog's BaseColorControl, then OK;
                        ' the new back colour must differ from the old one and match the dialog's
                        ' colour.
                        Dim swatch = box.Controls.OfType(Of Control).First(Function(c) c.GetType.Name = "BaseColorControl").Controls(5)
                        Raise(swatch, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                        Raise(swatch, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                        Raise(swatch, "OnClick", EventArgs.Empty)
                        Return Reply(box, "OK")
                    End Function)
        Dim before = rect.BackColor
        f.SetBackColorToolStripMenuItem.PerformClick()
        Assert.NotEqual(before.ToArgb, rect.BackColor.ToArgb)
        Assert.Equal(f.ColorDialog1.Color.ToArgb, rect.BackColor.ToArgb)
        f.Close()
    End Sub

    <Fact>
    Sub ArrowKeyReleaseMovesTheFocusedElementOnePixelUnlessLocked()
        Canvas()
        Dim elements As Object() = {MakeGlyph(), MakeLabel("Hi"), MakeRect()}
        Dim hits As Control() = {Control.FromHandle(CType(elements(0).BaseHWnd, IntPtr)), Control.FromHandle(CType(elements(1).BaseHWnd, IntPtr)), Control.FromHandle(elements(2).HWnd)}
        For i = 0 To 2
            Dim element = elements(i)
            ' Selecting through ChangeSelectedObject must give the element focus before its keys
            ' are raised.
            f.ChangeSelectedObject(element)
            Assert.True(Pump(Function() element.Focused))
            ' Releasing Right and then Down moves one pixel each, from 10,10 to 11,11; once
            ' locked, releasing Left changes nothing.
            Raise(hits(i), "OnKeyUp", New KeyEventArgs(Keys.Right))
            Raise(hits(i), "OnKeyUp", New KeyEventArgs(Keys.Down))
            Assert.Equal(New Point(11, 11), element.Location)
            element.locked = True
            Raise(hits(i), "OnKeyUp", New KeyEventArgs(Keys.Left))
            Assert.Equal(New Point(11, 11), element.Location)
        Next
        f.Close()
    End Sub

    <Fact>
    Sub DeleteTakesTheElementOffTheCanvasAndTheList()
        Dim frm = Canvas()
        Dim glyph = MakeGlyph()
        Dim hit = Control.FromHandle(CType(glyph.BaseHWnd, IntPtr))
        ' Button9 deletes the selection: the element and its window are hidden, and it leaves both
        ' the canvas children and the list.
        f.Button9.PerformClick()
        Assert.True(glyph.Hidden)
        Assert.False(hit.Visible)
        Assert.DoesNotContain(glyph, frm.Children.Cast(Of Object))
        Assert.DoesNotContain(glyph, f.ComboBox1.Items.Cast(Of Object))
        f.Close()
    End Sub
End Class
