Imports PelroRo
Imports PelroRo.Controls

Public Class PelroRoTests
    ''' <summary>A glyph whose left half is opaque and whose right half is clear.</summary>
    Private Function HalfOpaque(ByVal w As Integer, ByVal h As Integer) As Bitmap
        Dim b = Solid(w, h, Color.Transparent)
        For x = 0 To w \ 2 - 1
            For y = 0 To h - 1
                b.SetPixel(x, y, Color.Red)
            Next
        Next
        Return b
    End Function

    Private Function HitTestOf(ByVal bc As BlendControl) As Control
        Return Control.FromHandle(CType(bc.BaseHWnd, IntPtr))
    End Function

    <Fact>
    Sub ClickRegionIsExactlyThePixelsAboveTheBuffer()
        Dim form As New BlendForm(Solid(50, 50, Color.Blue))
        Dim bc As New BlendControl
        bc.Parent = form
        Dim glyph = Solid(6, 4, Color.Transparent)
        glyph.SetPixel(0, 0, Color.FromArgb(129, 1, 1, 1))
        glyph.SetPixel(5, 3, Color.FromArgb(255, 1, 1, 1))
        glyph.SetPixel(2, 3, Color.FromArgb(128, 1, 1, 1))
        glyph.SetPixel(3, 1, Color.FromArgb(40, 1, 1, 1))
        bc.Paint(glyph, True)
        Dim region = HitTestOf(bc).Region
        Dim inside As New List(Of String)
        For y = -1 To 4
            For x = -1 To 6
                If region.IsVisible(x, y) Then inside.Add(x & "," & y)
            Next
        Next
        Assert.Equal("0,0 5,3", String.Join(" ", inside))
        bc.TransparencyBuffer = 0.1
        bc.Paint(glyph, True)
        Assert.True(HitTestOf(bc).Region.IsVisible(3, 1))
    End Sub
End Class

Public Class BlendFormTests
    <Fact>
    Sub ShowsMovesFadesHidesAndClosesWithItsChildren()
        Dim form As New BlendForm(Solid(40, 30, Color.Blue))
        Dim added = 0, removed = 0, clicks = 0
        AddHandler form.ChildAdded, Sub() added += 1
        AddHandler form.ChildRemoved, Sub() removed += 1
        AddHandler form.Click, Sub() clicks += 1
        Dim bc As New BlendControl
        bc.Parent = form
        bc.Paint(Solid(5, 5, Color.Red), True)
        Dim host As New WindowsControlHost
        host.Parent = form
        Assert.Equal(2, added)

        form.Location = New Point(100, 50)
        bc.Location = New Point(10, 20)
        host.Location = New Point(5, 5)
        form.Location = New Point(200, 60)
        Assert.Equal(New Point(210, 80), bc.DesktopLocation)
        Assert.Equal(New Point(205, 65), host.DesktopLocation)

        form.Show()
        Dim window As Form = Control.FromHandle(form.HWnd)
        Assert.True(window.Visible)
        Assert.Equal(1.0, form.Opacity)
        Raise(window, "OnClick", EventArgs.Empty)
        Assert.Equal(1, clicks)

        form.Width = 80
        Assert.Equal(New Size(80, 30), form.LastBitmap.Size)
        Assert.Equal(New Size(80, 30), form.Size)

        form.GlobalOpacity = 0.5
        Assert.Equal(0.5, form.Opacity)
        Assert.Equal(0.5, bc.Opacity)
        Assert.Equal(0.5, host.Opacity, 2)

        form.Hide(True)
        Assert.False(window.Visible)
        Assert.True(bc.Hidden)
        Assert.True(host.Hidden)

        form.Children.Remove(host)
        Assert.Equal(1, removed)
        Dim child As Form = Control.FromHandle(bc.HWnd)
        form.Close()
        Assert.True(window.IsDisposed)
        Assert.True(child.IsDisposed)
    End Sub

    <Fact>
    Sub DraggableFormAndDragHandleFollowTheCursor()
        Dim form As New BlendForm(Solid(40, 30, Color.Blue))
        Dim bc As New BlendControl
        bc.Parent = form
        bc.Paint(Solid(5, 5, Color.Red), True)
        form.Location = New Point(100, 100)
        form.Show()
        Cursor.Position = New Point(300, 300)
        Pump(Function() Cursor.Position = New Point(300, 300), 500)

        form.Draggable = True
        Dim window As Form = Control.FromHandle(form.HWnd)
        Raise(window, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Cursor.Position = New Point(310, 305)
        Assert.True(Pump(Function() form.Location = New Point(110, 105)))
        Raise(window, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))

        bc.IsParentDragHandle = True
        Dim hit = Control.FromHandle(CType(bc.BaseHWnd, IntPtr))
        Raise(hit, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Cursor.Position = New Point(330, 300)
        Assert.True(Pump(Function() form.Location = New Point(130, 100)))
        Raise(hit, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Cursor.Position = New Point(340, 340)
        Pump(Function() False, 100)
        Assert.Equal(New Point(130, 100), form.Location)
        form.Close()
    End Sub
End Class
