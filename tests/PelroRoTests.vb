Imports PelroRo
Imports PelroRo.Controls

Public Class PelroRoTests
    ''' <summary>A glyph whose left half is opaque and whose right half is clear.</summary>
    Private Function HalfOpaque(ByVal w As Integer, ByVal h As Integer) As Bitmap
        ' For w = 5, w \ 2 - 1 is 1, so columns 0 and 1 turn red and columns 2 to 4 stay clear.
        ' Integer division puts an odd middle column in the clear half.
        Dim b = Solid(w, h, Color.Transparent)
        For x = 0 To w \ 2 - 1
            For y = 0 To h - 1
                b.SetPixel(x, y, Color.Red)
            Next
        Next
        Return b
    End Function

    Private Function HitTestOf(ByVal bc As BlendControl) As Control
        ' BaseHWnd is converted to IntPtr before the lookup. The control found is the hit-test
        ' control whose Region, visibility and child index these tests read.
        Return Control.FromHandle(CType(bc.BaseHWnd, IntPtr))
    End Function

    <Fact>
    Sub ClickRegionIsExactlyThePixelsAboveTheBuffer()
        Dim form As New BlendForm(Solid(50, 50, Color.Blue))
        Dim bc As New BlendControl
        bc.Parent = form
        ' The four alphas, 129, 255, 128 and 40, bracket the half-way mark. Only the 129 and 255
        ' pixels end up in the region, so with the default buffer the cut falls between alphas 128
        ' and 129.
        Dim glyph = Solid(6, 4, Color.Transparent)
        glyph.SetPixel(0, 0, Color.FromArgb(129, 1, 1, 1))
        glyph.SetPixel(5, 3, Color.FromArgb(255, 1, 1, 1))
        glyph.SetPixel(2, 3, Color.FromArgb(128, 1, 1, 1))
        glyph.SetPixel(3, 1, Color.FromArgb(40, 1, 1, 1))
        bc.Paint(glyph, True)
        Dim region = HitTestOf(bc).Region
        Dim inside As New List(Of String)
        ' The scan runs one pixel past every edge, x from -1 to 6 and y from -1 to 4. The expected
        ' string therefore also proves that nothing outside the 6 x 4 glyph is clickable.
        ' Row-major order gives "0,0 5,3".
        For y = -1 To 4
            For x = -1 To 6
                If region.IsVisible(x, y) Then inside.Add(x & "," & y)
            Next
        Next
        Assert.Equal("0,0 5,3", String.Join(" ", inside))
        ' With a buffer of 0.1, the alpha-40 pixel at (3, 1) counts, since 40 / 255 is about 0.16.
        ' The glyph is painted again before the region is read.
        bc.TransparencyBuffer = 0.1
        bc.Paint(glyph, True)
        Assert.True(HitTestOf(bc).Region.IsVisible(3, 1))
    End Sub
End Class

Public Class BlendFormTests
    <Fact>
    Sub ShowsMovesFadesHidesAndClosesWithItsChildren()
        Dim form As New BlendForm(Solid(40, 30, Color.Blue))
        Dim added = 0, removed = 0, clicks = 0, downs = 0, ups = 0
        AddHandler form.ChildAdded, Sub() added += 1
        AddHandler form.ChildRemoved, Sub() removed += 1
        AddHandler form.Click, Sub() clicks += 1
        AddHandler form.MouseDown, Sub() downs += 1
        AddHandler form.MouseUp, Sub() ups += 1
        Dim bc = Placed(form)
        Dim host As New WindowsControlHost
        host.Parent = form
        ' Both the placed control and the host raise ChildAdded, giving two.
        Assert.Equal(2, added)

        ' Children keep their offsets from the form. After the form moves to (200, 60), the
        ' control at (10, 20) is at (210, 80) on the desktop and the host at (5, 5) is at (205,
        ' 65). The earlier place (100, 50) plays no part.
        form.Location = New Point(100, 50)
        bc.Location = New Point(10, 20)
        host.Location = New Point(5, 5)
        form.Location = New Point(200, 60)
        Assert.Equal(New Point(210, 80), bc.DesktopLocation)
        Assert.Equal(New Point(205, 65), host.DesktopLocation)

        form.Show()
        ' HWnd leads to a real Form. Mouse and click events raised on that Form must reach the
        ' BlendForm's own events.
        Dim window As Form = Control.FromHandle(form.HWnd)
        Assert.True(window.Visible)
        Assert.Equal(1.0, form.Opacity)
        Raise(window, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Raise(window, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Raise(window, "OnClick", EventArgs.Empty)
        ' Each raised event reaches its handler exactly once.
        Assert.Equal("1 1 1", String.Join(" ", downs, ups, clicks))

        ' Widening to 80 keeps the height of 30, and LastBitmap is rebuilt at the new size.
        form.Width = 80
        Assert.Equal(New Size(80, 30), form.LastBitmap.Size)
        Assert.Equal(New Size(80, 30), form.Size)

        ' GlobalOpacity reaches the form and both children. The host's value is compared to two
        ' places only.
        form.GlobalOpacity = 0.5
        Assert.Equal(0.5, form.Opacity)
        Assert.Equal(0.5, bc.Opacity)
        Assert.Equal(0.5, host.Opacity, 2)
        ' StartingOpacity also sets the current opacity, to 0.4 here.
        form.StartingOpacity = 0.4
        Assert.Equal(0.4, form.Opacity, 6)
        form.GlobalOpacity = form.Opacity

        ' Hide(True) hides the window and marks every child Hidden.
        form.Hide(True)
        Assert.False(window.Visible)
        Assert.True(bc.Hidden)
        Assert.True(host.Hidden)

        ' Removing the host through Children raises ChildRemoved once.
        form.Children.Remove(host)
        Assert.Equal(1, removed)
        ' The child window is fetched before Close so that its disposal can be checked afterwards.
        Dim child As Form = Control.FromHandle(bc.HWnd)
        form.Close()
        Assert.True(window.IsDisposed)
        Assert.True(child.IsDisposed)
    End Sub

    <Fact>
    Sub DraggableFormAndDragHandleFollowTheCursor()
        Dim form As New BlendForm(Solid(40, 30, Color.Blue))
        Dim bc = Placed(form)
        form.Location = New Point(100, 100)
        form.Show()
        ' The test waits for the cursor to read (300, 300) before dragging, so each move is
        ' measured from a known point.
        Cursor.Position = New Point(300, 300)
        Pump(Function() Cursor.Position = New Point(300, 300), 500)

        form.Draggable = True
        Dim window As Form = Control.FromHandle(form.HWnd)
        ' While the button is down, a cursor move of (10, 5) carries the form from (100, 100) to
        ' (110, 105).
        Raise(window, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Cursor.Position = New Point(310, 305)
        Assert.True(Pump(Function() form.Location = New Point(110, 105)))
        Raise(window, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))

        ' With the child as drag handle, a press on its hit-test control drags the parent. The
        ' move of (20, -5) from (310, 305) takes the form from (110, 105) to (130, 100).
        bc.IsParentDragHandle = True
        Dim hit = Control.FromHandle(CType(bc.BaseHWnd, IntPtr))
        Raise(hit, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Cursor.Position = New Point(330, 300)
        Assert.True(Pump(Function() form.Location = New Point(130, 100)))
        Raise(hit, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        ' After the release, moving the cursor must leave the form at (130, 100).
        Cursor.Position = New Point(340, 340)
        Pump(Function() False, 100)
        Assert.Equal(New Point(130, 100), form.Location)
        form.Close()
    End Sub
End Class

Public Class BlendControlTests
    <Fact>
    Sub ShowsHidesMovesSizesAndForwardsItsEvents()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        form.Location = New Point(100, 100)
        form.Show()
        Dim bc = Placed(form)
        Dim hit = Control.FromHandle(CType(bc.BaseHWnd, IntPtr))
        Dim shown = 0, downs = 0, keyups = 0
        AddHandler bc.OnShow, Sub() shown += 1
        AddHandler bc.MouseDown, Sub() downs += 1
        AddHandler bc.KeyUp, Sub() keyups += 1

        ' Show and the later un-hiding each raise OnShow, giving two. Setting Hidden to True
        ' raises none.
        bc.Show()
        Assert.True(hit.Visible)
        ' The control's own window is owned by the form's window, compared by handle.
        Assert.Equal(CType(form.HWnd, IntPtr), CType(Control.FromHandle(bc.HWnd), Form).Owner.Handle)
        bc.Hidden = True
        Assert.False(hit.Visible)
        bc.Hidden = False
        Assert.True(hit.Visible)
        Assert.Equal(2, shown)

        ' Location is relative to the form: (10, 20) on a form at (100, 100) gives (110, 120) on
        ' the desktop. The hit-test control keeps (10, 20), its place inside the form window.
        bc.Location = New Point(10, 20)
        Assert.Equal(New Point(110, 120), bc.DesktopLocation)
        Assert.Equal(New Point(10, 20), hit.Location)
        ' Size reaches the hit-test control, but LastBitmap is 5 x 5 afterwards, not 12 x 7, so a
        ' new Size does not resize the painted glyph.
        bc.Size = New Size(12, 7)
        Assert.Equal(New Size(12, 7), hit.Size)
        Assert.Equal(New Size(5, 5), bc.LastBitmap.Size)
        bc.Opacity = 0.5
        Assert.Equal(0.5, bc.Opacity)
        bc.Cursor = Cursors.Hand
        Assert.Same(Cursors.Hand, hit.Cursor)
        ' SetRegion replaces the hit-test region. With a 1 x 1 rectangle, the point (2, 2) falls
        ' outside.
        bc.SetRegion(New Region(New Rectangle(0, 0, 1, 1)))
        Assert.False(hit.Region.IsVisible(2, 2))

        ' Events raised on the hit-test control come back as the BlendControl's own MouseDown and
        ' KeyUp.
        Raise(hit, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Raise(hit, "OnKeyUp", New KeyEventArgs(Keys.A))
        Assert.Equal(1, downs)
        Assert.Equal(1, keyups)
        ' MouseTransparent hides the hit-test control, and clearing it shows the control again.
        bc.MouseTransparent = True
        Assert.False(hit.Visible)
        bc.MouseTransparent = False
        Assert.True(hit.Visible)

        ' Hide is called first, yet the hit-test control is visible while the dialog is open. Its
        ' visibility is read inside the callback, before the dialog is dismissed.
        bc.Hide()
        Dim clickable = False
        AnswerModal(Function(box)
                        clickable = hit.Visible
                        Return Dismiss(box)
                    End Function)
        bc.ShowDialog()
        Assert.True(clickable)

        ' FromHandle maps the control's window handle back to the same BlendControl object.
        Assert.Same(bc, bc.FromHandle(CType(bc.HWnd, IntPtr)))
        ' Disposing the BlendControl also disposes its hit-test control.
        bc.Dispose()
        Assert.True(hit.IsDisposed)
    End Sub

    <Fact>
    Sub ParentIsSetOnceAndANegativeLocationIsOnlyRemembered()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        form.Location = New Point(100, 100)
        Dim bc = Placed(form)
        ' A second Parent throws ApplicationException and leaves the first parent and its single
        ' child in place.
        Assert.Throws(Of ApplicationException)(Sub() bc.Parent = New BlendForm(Solid(5, 5, Color.Blue)))
        Assert.Same(form, bc.Parent)
        Assert.Equal(1, form.Children.Count)
        ' A negative coordinate is stored in Location but not applied. The desktop place stays
        ' (110, 110), from the earlier (10, 10).
        bc.Location = New Point(10, 10)
        bc.Location = New Point(-5, 30)
        Assert.Equal(New Point(-5, 30), bc.Location)
        Assert.Equal(New Point(110, 110), bc.DesktopLocation)
    End Sub

    <Fact>
    Sub ZOrderCallsRaiseTheirEvents()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        Dim bc = Placed(form)
        Dim seen As New List(Of String)
        AddHandler bc.BroughtToFront, Sub() seen.Add("front")
        AddHandler bc.SentToBack, Sub() seen.Add("back")
        AddHandler bc.BroughtForward, Sub() seen.Add("forward")
        AddHandler bc.SentBackward, Sub() seen.Add("backward")
        ' Each z-order call raises its own event once, in the order of the calls.
        bc.BringToFront()
        bc.SendToBack()
        bc.BringForward()
        bc.SendBackward()
        Assert.Equal("front back forward backward", String.Join(" ", seen))
    End Sub

    <Fact>
    Sub FocusingOneChildUnfocusesItsSiblings()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        form.Show()
        Dim a = Placed(form)
        Dim b = Placed(form)
        a.Show()
        b.Show()
        ' Focus is read through Pump rather than at once. Setting a.Focused must also clear
        ' b.Focused.
        b.Focused = True
        Pump(Function() b.Focused, 500)
        a.Focused = True
        Assert.True(Pump(Function() a.Focused And Not b.Focused, 1000))
        form.Close()
    End Sub
End Class

Public Class AnimationTests
    ''' <summary>
    ''' Every glyph is one solid colour at 6 x 6, so the pixel at (3, 3) tells which glyph or
    ''' overlay was drawn last.
    ''' </summary>
    Private Function Glyphs(ParamArray colors() As Color) As GlyphList
        Dim l As New GlyphList
        For Each c In colors
            l.Add(Solid(6, 6, c))
        Next
        Return l
    End Function

    <Fact>
    Sub PlayForeverLoopsWithTheOverlayUntilStopped()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        Dim bc As New BlendControl
        bc.Parent = form
        ' The lime overlay is as large as each glyph, and (3, 3) reads lime whichever frame is
        ' showing.
        bc.AnimationOverlay = Solid(6, 6, Color.Lime)
        Dim frames = 0
        AddHandler bc.AnimationFrameChanged, Sub() frames += 1
        ' Waiting for three frame changes with only two glyphs shows that the animation loops.
        bc.SetAnimation(Glyphs(Color.Red, Color.Blue), 10, AnimationType.PlayForever)
        Assert.True(bc.IsAnimating)
        Assert.True(Pump(Function() frames >= 3))
        Assert.Equal(Color.Lime.ToArgb, bc.LastBitmap.GetPixel(3, 3).ToArgb)
        ' After StopAnimation, the frame count read after one wait equals the count after a second
        ' wait.
        bc.StopAnimation(Nothing, False)
        Assert.False(bc.IsAnimating)
        Pump(Function() False, 100)
        Dim n = frames
        Pump(Function() False, 100)
        Assert.Equal(n, frames)
    End Sub

    <Fact>
    Sub PlayOnceStopsOnItsLastGlyph()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        Dim bc As New BlendControl
        bc.Parent = form
        ' PlayOnce over red, lime and blue ends on blue, the last glyph.
        bc.SetAnimation(Glyphs(Color.Red, Color.Lime, Color.Blue), 10, AnimationType.PlayOnce)
        Assert.True(Pump(Function() Not bc.IsAnimating))
        Assert.Equal(Color.Blue.ToArgb, bc.LastBitmap.GetPixel(3, 3).ToArgb)
    End Sub

    <Fact>
    Sub PlayOnceStartedPastTheEndOfItsGlyphsStops()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        Dim bc As New BlendControl
        bc.Parent = form
        ' The endless animation runs until its fourth glyph, yellow, is drawn, and is then
        ' replaced by a two-glyph PlayOnce.
        bc.SetAnimation(Glyphs(Color.Red, Color.Lime, Color.Blue, Color.Yellow), 10, AnimationType.PlayForever)
        Assert.True(Pump(Function() bc.LastBitmap IsNot Nothing AndAlso bc.LastBitmap.GetPixel(3, 3).ToArgb = Color.Yellow.ToArgb))
        bc.SetAnimation(Glyphs(Color.Red, Color.Lime), 10, AnimationType.PlayOnce)
        Assert.True(Pump(Function() Not bc.IsAnimating))
        ' Yellow, a colour not in the new list, is still painted after the stop.
        Assert.Equal(Color.Yellow.ToArgb, bc.LastBitmap.GetPixel(3, 3).ToArgb)
    End Sub
End Class

Public Class ControlsTests
    <Fact>
    Sub ButtonDrawsTheStateGlyphWithCentredTextAndFollowsTheMouse()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        Dim b As New BlendButton
        ' Each state gets its own solid 30 x 16 glyph, so the pixel at (0, 0) shows which state is
        ' drawn.
        b.States_Normal.Glyphs(0) = Solid(30, 16, Color.White)
        b.States_MouseOver.Glyphs(0) = Solid(30, 16, Color.Yellow)
        b.States_MouseDown.Glyphs(0) = Solid(30, 16, Color.Gray)
        b.States_Disabled.Glyphs(0) = Solid(30, 16, Color.Silver)
        ' Only the MouseOver state shifts its text, by one pixel to the right.
        b.States_MouseOver.TextOffset = New Point(1, 0)
        b.Parent = form
        b.Text = "II"
        b.Show()
        Dim hit = Control.FromHandle(CType(b.BaseHWnd, IntPtr))
        Assert.Equal(Color.White.ToArgb, b.LastBitmap.GetPixel(0, 0).ToArgb)
        ' Pixels with red below 128 on row 8, the middle row of the 16-pixel glyph, belong to the
        ' text. A midpoint between 12 and 17 shows the text is centred in the 30-pixel width,
        ' whose centre is 15.
        Dim dark = Enumerable.Range(0, 30).Where(Function(x) b.LastBitmap.GetPixel(x, 8).R < 128).ToList
        Assert.NotEmpty(dark)
        Assert.InRange((dark.First + dark.Last) / 2, 12, 17)

        ' Entering gives MouseOver. A press draws the gray MouseDown glyph, the release returns to
        ' MouseOver while the pointer is still inside, and leaving returns to Normal.
        Raise(hit, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal(States.MouseOver, b.ButtonState)
        Assert.Equal(Color.Yellow.ToArgb, b.LastBitmap.GetPixel(0, 0).ToArgb)
        Raise(hit, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Assert.Equal(Color.Gray.ToArgb, b.LastBitmap.GetPixel(0, 0).ToArgb)
        Raise(hit, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Assert.Equal(States.MouseOver, b.ButtonState)
        Raise(hit, "OnMouseLeave", EventArgs.Empty)
        Assert.Equal(States.Normal, b.ButtonState)

        ' Once disabled, mouse entry puts the button in Disabled with the silver glyph.
        b.Enabled = False
        Raise(hit, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal(States.Disabled, b.ButtonState)
        Assert.Equal(Color.Silver.ToArgb, b.LastBitmap.GetPixel(0, 0).ToArgb)
    End Sub

    <Fact>
    Sub AnimatedButtonStatePlaysItsGlyphs()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        Dim b As New BlendButton
        b.States_Normal.Glyphs(0) = Solid(30, 16, Color.White)
        ' Two glyphs, IsAnimation and an interval of 10 make MouseOver an animation. DoMouseEnter
        ' starts it without a raised event.
        b.States_MouseOver.Glyphs = New GlyphList From {Solid(30, 16, Color.Red), Solid(30, 16, Color.Lime)}
        b.States_MouseOver.IsAnimation = True
        b.States_MouseOver.Interval = 10
        b.Parent = form
        b.Show()
        b.DoMouseEnter()
        Assert.True(b.IsAnimating)
        Assert.True(Pump(Function() b.LastBitmap.GetPixel(0, 0).ToArgb = Color.Red.ToArgb))
    End Sub

    <Fact>
    Sub LabelDrawsItsTextAsItsSettingsSay()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        Dim l As New BlendLabel
        ' Nothing is accepted as text before the label has a parent.
        l.Text = Nothing
        l.Parent = form
        l.Text = "Hello there, wide world"
        l.TextColor = Color.Red
        ' The one-line size is the base for every later comparison.
        Dim oneLine = l.LastBitmap.Size
        Assert.True(oneLine.Width > 40)
        ' Some pixel on the middle row is exactly red, so the text colour is drawn there
        ' unblended.
        Assert.Contains(Color.Red.ToArgb, Enumerable.Range(0, oneLine.Width).Select(Function(x) l.LastBitmap.GetPixel(x, oneLine.Height \ 2).ToArgb))

        ' With Multiline on and a width of 40, the text wraps: it becomes taller than one line and
        ' no wider than 40.
        l.Multiline = True
        l.MultilineWidth = 40
        Assert.True(l.LastBitmap.Height > oneLine.Height)
        Assert.True(l.LastBitmap.Width <= 40)

        ' Turning on UseMaxWidth turns Multiline off and clips the bitmap to 30 wide at the
        ' one-line height.
        l.UseMaxWidth = True
        l.MaxWidth = 30
        Assert.False(l.Multiline)
        Assert.Equal(New Size(30, oneLine.Height), l.LastBitmap.Size)

        ' OffSet adds to the bitmap size, so (4, 2) turns 30 x h into 34 x (h + 2).
        l.OffSet = New Point(4, 2)
        Assert.Equal(New Size(34, oneLine.Height + 2), l.LastBitmap.Size)
        ' A 20-point font adds more than 10 pixels of height over the first single line.
        l.Font = New Font(FontFamily.GenericSansSerif, 20)
        Assert.True(l.LastBitmap.Height > oneLine.Height + 10)

        Dim hit = Control.FromHandle(CType(l.BaseHWnd, IntPtr))
        ' For a single ".", the top-right corner is clear and outside the region. UseSquareRegion
        ' brings that corner in.
        l.Text = "."
        Assert.False(hit.Region.IsVisible(l.LastBitmap.Width - 1, 0))
        l.UseSquareRegion = True
        Assert.True(hit.Region.IsVisible(l.LastBitmap.Width - 1, 0))
    End Sub

    <Fact>
    Sub HostShowsAFormAsAChild()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        form.Location = New Point(100, 100)
        Dim host As New WindowsControlHost
        host.Parent = form
        ' A host cannot be given a parent twice, even when it is the same form.
        Assert.Throws(Of ApplicationException)(Sub() host.Parent = form)
        Dim window As Form = Control.FromHandle(host.HWnd)
        ' StartingOpacity set before Show is the opacity after Show, checked to two places.
        host.StartingOpacity = 0.5
        host.Show()
        Assert.True(window.Visible)
        Assert.Equal(0.5, host.Opacity, 2)
        ' Host places work as a BlendControl's do. (10, 20) on a form at (100, 100) puts the
        ' window at (110, 120), while (-1, 5) is kept in Location and the window stays where it
        ' was.
        host.Location = New Point(10, 20)
        Assert.Equal(New Point(110, 120), window.Location)
        host.Location = New Point(-1, 5)
        Assert.Equal(New Point(110, 120), host.DesktopLocation)
        Assert.Equal(New Point(-1, 5), host.Location)
        ' Size, BackColor and TransparencyKey pass straight to the hosted window.
        host.Size = New Size(50, 40)
        host.BackColor = Color.Red
        host.TransparencyKey = Color.Lime
        Assert.Equal(New Size(50, 40), window.Size)
        Assert.Equal(Color.Red, window.BackColor)
        Assert.Equal(Color.Lime, window.TransparencyKey)
        Dim b As New Button
        ' Controls added to the host become children of its window.
        host.Controls.Add(b)
        Assert.Same(window, b.Parent)
        host.Paint()
        Dim clicks = 0
        AddHandler host.Click, Sub() clicks += 1
        Raise(window, "OnClick", EventArgs.Empty)
        Assert.Equal(1, clicks)
        host.Hidden = True
        Assert.False(window.Visible)
        host.Hidden = False
        Assert.True(window.Visible)
        window.Close()
    End Sub

    <Fact>
    Sub AutomaticMouseTransparencyFlipsWithZOrder()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        Dim host As New WindowsControlHost
        host.Parent = form
        Dim seen As New List(Of String)
        AddHandler host.SentToBack, Sub() seen.Add("back")
        AddHandler host.BroughtToFront, Sub() seen.Add("front")
        ' With the automatic mode on, sending back makes the host transparent and bringing forward
        ' clears it. An explicit SetMouseTransparent(True) holds until the next move forward.
        host.AutomaticMouseTransparency = True
        host.SendToBack()
        Assert.True(host.IsMouseTransparent)
        host.SetMouseTransparent(True)
        Assert.True(host.IsMouseTransparent)
        host.BringForward()
        Assert.False(host.IsMouseTransparent)
        host.SendBackward()
        Assert.True(host.IsMouseTransparent)
        host.BringToFront()
        Assert.False(host.IsMouseTransparent)
        ' With the automatic mode off, BringToFront leaves the host transparent until
        ' SetMouseTransparent(False).
        host.AutomaticMouseTransparency = False
        host.BringToFront()
        Assert.True(host.IsMouseTransparent)
        host.SetMouseTransparent(False)
        Assert.False(host.IsMouseTransparent)
        ' Only SentToBack and BroughtToFront are handled, so BringForward and SendBackward add
        ' nothing to the list.
        Assert.Equal("back front front", String.Join(" ", seen))
    End Sub

    <Fact>
    Sub GroupPassesCallsOnAndMovesMembersByTheChange()
        Dim form As New BlendForm(Solid(60, 60, Color.Blue))
        form.Show()
        Dim bc = Placed(form)
        Dim host As New WindowsControlHost
        host.Parent = form
        Dim inner As New BlendGroup
        ' bc2 sits in an inner group nested in the outer one, while bc and host are direct
        ' members.
        Dim bc2 = Placed(form)
        inner.Controls.Add(bc2)
        Dim group As New BlendGroup
        group.Controls.Add(bc)
        group.Controls.Add(host)
        group.Controls.Add(inner)
        Assert.Equal(ObjectType.BlendGroup, inner.Type)

        ' Setting the group Location twice to (10, 10) moves the members only once, since each
        ' member moves by the change. (1, 2), (3, 4) and (5, 6) become (11, 12), (13, 14) and (15,
        ' 16), including bc2 in the nested group.
        bc.Location = New Point(1, 2)
        bc2.Location = New Point(3, 4)
        host.Location = New Point(5, 6)
        group.Location = New Point(10, 10)
        group.Location = New Point(10, 10)
        Assert.Equal(New Point(11, 12), bc.Location)
        Assert.Equal(New Point(13, 14), bc2.Location)
        Assert.Equal(New Point(15, 16), host.Location)

        ' Show and Hide reach the nested bc2 as well as the direct members.
        group.Show()
        Assert.True(Control.FromHandle(CType(bc2.BaseHWnd, IntPtr)).Visible)
        Assert.True(Control.FromHandle(host.HWnd).Visible)
        group.Hide()
        Assert.True(bc.Hidden And bc2.Hidden And host.Hidden)
        Dim fronts = 0
        AddHandler bc2.BroughtToFront, Sub() fronts += 1
        ' BringToFront reaches bc2 through the inner group and raises its event once.
        group.BringToFront()
        Assert.Equal(1, fronts)

        group.Show()
        group.SendToBack()
        Dim window As Form = Control.FromHandle(form.HWnd)
        ' In Windows Forms a higher child index lies further back, so after the group is sent back
        ' bc sits behind bc2.
        Dim depth = Function(b As BlendControl) window.Controls.GetChildIndex(Control.FromHandle(CType(b.BaseHWnd, IntPtr)))
        Assert.True(depth(bc) > depth(bc2))
        form.Close()
    End Sub

    <Fact>
    Sub RegionTileAndGlyphsFromADtisFile()
        Dim b = Solid(4, 2, Color.Transparent)
        b.SetPixel(3, 0, Color.Red)
        b.SetPixel(0, 1, Color.Red)
        ' With a threshold of 0.5, only the two red pixels are inside. (4, 0) lies past the
        ' 4-pixel width.
        Dim r = GenerateRegion(b, 0.5)
        Assert.True(r.IsVisible(3, 0) And r.IsVisible(0, 1))
        Assert.False(r.IsVisible(0, 0) Or r.IsVisible(3, 1) Or r.IsVisible(4, 0))
        ' A 24-bit bitmap has no alpha channel, and its white pixel still counts as inside.
        Dim opaque As New Bitmap(2, 1, Imaging.PixelFormat.Format24bppRgb)
        Graphics.FromImage(opaque).Clear(Color.White)
        Assert.True(GenerateRegion(opaque, 0.5).IsVisible(1, 0))

        ' SafeTile repeats the 4 x 2 bitmap out to 9 x 3. (7, 0) maps to (3, 0) and (4, 1) maps to
        ' (0, 1), both red.
        Dim t = SafeTile(b, New Size(9, 3))
        Assert.Equal(New Size(9, 3), t.Size)
        Assert.Equal(Color.Red.ToArgb, t.GetPixel(7, 0).ToArgb)
        Assert.Equal(Color.Red.ToArgb, t.GetPixel(4, 1).ToArgb)

        Dim p = SavedSequence(3, 10)
        Dim glyphs As GlyphList
        ' Another stream holds the file open with FileShare.Read, and the load must still succeed.
        Using reader As New IO.FileStream(p, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            glyphs = LoadGlyphsFromDTISfile(p)
        End Using
        Assert.Equal(3, glyphs.Count)
        Assert.Equal(120, glyphs(2).GetPixel(0, 0).R)
        ' A file from ForeignSequence fails with SerializationException.
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() LoadGlyphsFromDTISfile(ForeignSequence()))
    End Sub
End Class
