''' <summary>
''' Shows a bitmap-drawn control as two windows. The BlendControlBase displays the glyph through
''' SetBitmap at the current opacity, and its HitTest user control receives the mouse and keyboard
''' input that this class re-raises as its own events. Paint records the last glyph and its size;
''' Size reads that size and tiles from that glyph on resize, and the animation timer composites
''' AnimationOverlay onto each GlyphList frame before painting it. Positions are relative to a
''' BlendForm parent that can be set only once, and it must be set before Location is read or
''' written, because both read the parent's location. With IsParentDragHandle on, a mouse-down
''' starts a fast timer that moves the parent with the cursor until mouse-up.
''' </summary>
Public Class BlendControl
    Inherits BlendObject

    ''' <summary>
    ''' The window that draws the glyph; its HitTest control is the surface that takes input, and
    ''' every show, hide and z-order call acts on both.
    ''' </summary>
    Private WithEvents bc As BlendControlBase
    Private WithEvents iparent As BlendForm
    Private WithEvents api As Win32

    Private opac As Double
    Private bit As Bitmap
    Private drawnsize As Size
    ''' <summary>
    ''' Parent location and screen cursor position captured at mouse-down; each drag tick offsets
    ''' the parent by the cursor's movement since then.
    ''' </summary>
    Private oldloc, oldcur As Point
    Private isdh As Boolean
    Private WithEvents tim As Timer
    Private startopac As Double
    ''' <summary>
    ''' Drawn over every animation frame, stretched to the frame's size; if drawing it throws, for
    ''' example because it is Nothing, the bare glyph is painted instead.
    ''' </summary>
    Public AnimationOverlay As Bitmap
    Public Event AnimationFrameChanged()
    Private ihidden As Boolean
    Public Event OnHide()
    Private g As Graphics
    ''' <summary>
    ''' Index into aniGlyphs of the frame last painted; it is advanced before painting, so the first
    ''' tick shows index 1.
    ''' </summary>
    Private aniPOS As Integer
    Private animating As Boolean
    Private WithEvents AniTimer As Timer
    Private aniGlyphs As GlyphList
    Private atype As AnimationType
    ''' <summary>
    ''' Set by the Parent setter so that a second assignment throws.
    ''' </summary>
    Private parentset As Boolean
    Public Event SentToBack()
    Public Event BroughtToFront()
    Public Event BroughtForward()
    Public Event SentBackward()
    ''' <summary>
    ''' Holds the last value given to Location, which the getter returns from then on, even when the
    ''' window was not moved.
    ''' </summary>
    Private cachedlocation As Point
    Private usecachedlocation As Boolean
    Private WithEvents hitevents As System.Windows.Forms.UserControl
    Private imousetransparent As Boolean

    Public Sub New()
        Me.bc = New BlendControlBase
        ' hitevents refers to the same control as bc.HitTest, so the Handles clauses below forward
        ' input from the hit-test window.
        Me.hitevents = Me.bc.HitTest
        Me.api = New Win32
        Me.tim = New Timer
        Me.AniTimer = New Timer
        ' Full opacity, which Paint turns into an alpha of 255.
        Me.opac = 1
        Me.Type = ObjectType.BlendControl
        ' These are wired in addition to the Handles-based OnMouseDown and OnMouseUp, so a press
        ' both starts a drag and is re-raised to listeners.
        AddHandler Me.hitevents.MouseDown, AddressOf BlendControl_MouseDown
        AddHandler Me.hitevents.MouseUp, AddressOf BlendControl_MouseUp
    End Sub
    ''' <summary>
    ''' The region shapes only the hit-test window, so input outside it is not received; the drawn
    ''' bitmap is unchanged.
    ''' </summary>
    Public Sub SetRegion(ByVal reg As Region)
        Me.bc.HitTest.Region = reg
    End Sub

    Public Property Cursor() As Windows.Forms.Cursor
        Get
            Return Me.bc.HitTest.Cursor
        End Get
        Set(ByVal Value As Windows.Forms.Cursor)
            Me.bc.HitTest.Cursor = Value
        End Set
    End Property

    ''' <summary>
    ''' Also sets the current opacity, but unlike Opacity it does not repaint, so the value applies
    ''' at the next Paint.
    ''' </summary>
    Public Property StartingOpacity() As Double
        Get
            Return Me.startopac
        End Get
        Set(ByVal Value As Double)
            Me.startopac = Value
            Me.opac = Value
        End Set
    End Property

    ''' <summary>
    ''' Each tick moves the parent so that it follows the cursor: with the parent at (100,100), the
    ''' press at (150,120) and the cursor now at (160,125), the parent goes to (110,105).
    ''' </summary>
    Private Sub tim_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tim.Tick
        If Me.isdh = True Then
            Me.Parent.Location = Me.oldloc - Me.oldcur + Cursor.Position
        End If
    End Sub

    Public Property TransparencyBuffer() As Double
        Get
            Return Me.bc.transbuff
        End Get
        Set(ByVal Value As Double)
            Me.bc.transbuff = Value
        End Set
    End Property

    Private Sub BlendControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.Shift = System.Windows.Forms.Keys.Alt And e.KeyCode = System.Windows.Forms.Keys.F4 Then
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' The 3 ms interval keeps the parent close behind the cursor; the start points are captured
    ''' before the timer starts, because tim_Tick reads them.
    ''' </summary>
    Private Sub BlendControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.isdh = True Then
            Me.tim.Interval = 3
            Me.oldloc = Me.Parent.Location
            Me.oldcur = Cursor.Position
            Me.tim.Start()
        End If
    End Sub

    Private Sub BlendControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.isdh = True Then
            Me.tim.Stop()
        End If
    End Sub

    Public Property IsParentDragHandle() As Boolean
        Get
            Return Me.isdh
        End Get
        Set(ByVal Value As Boolean)
            Me.isdh = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting repaints the last glyph with the new alpha: 0.5 gives CByte(127.5), which rounds to
    ''' 128. A value outside 0 to 1 overflows CByte, and Paint swallows that overflow, so the window
    ''' keeps its old look.
    ''' </summary>
    Public Property Opacity() As Double
        Get
            Return Me.opac
        End Get
        Set(ByVal Value As Double)
            Me.opac = Value
            Me.Paint(Me.bit, False)
        End Set
    End Property

    ''' <summary>
    ''' Displays this BlendControl as a modal dialog box with no owner window. 
    ''' </summary>
    Public Sub ShowDialog()
        ' The hit-test window is shown first, since the modal call returns only once the dialog
        ' has closed.
        Me.bc.HitTest.Show()
        Me.bc.ShowDialog()
    End Sub

    Public Property Hidden() As Boolean
        Get
            Return Me.ihidden
        End Get
        Set(ByVal Value As Boolean)
            ' Show and Hide also set ihidden and raise OnShow or OnHide.
            Me.ihidden = Value
            If Me.ihidden = False Then
                Me.Show()
            Else
                Me.Hide()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The hit-test window is shown only when the control is not mouse-transparent, so a
    ''' transparent control is visible but gets no input.
    ''' </summary>
    Public Sub Show()
        Me.ihidden = False
        Me.api.iSafeShowWindow(Me.HWnd)
        Me.bc.SafeShow()
        If Me.imousetransparent Then
        Else
            Me.bc.HitTest.Show()
        End If
        RaiseEvent OnShow()
    End Sub

    Public Event OnShow()

    Public Sub Hide()
        Me.bc.Visible = False
        Me.bc.HitTest.Visible = False
        Me.ihidden = True
        RaiseEvent OnHide()
    End Sub

    ''' <summary>
    ''' The glyph and its size are recorded only after SetBitmap succeeds, and any exception is
    ''' swallowed, so a failed paint leaves LastBitmap and Size at their previous values. The glyph
    ''' is kept by reference, so the caller must not dispose it while Opacity or Size may still
    ''' repaint from it.
    ''' </summary>
    Public Sub Paint(ByVal Glyph As Bitmap, ByVal RegionChanged As Boolean)
        Try
            Me.bc.SetBitmap(Glyph, CByte(Me.opac * 255), RegionChanged)
            Me.bit = Glyph
            Me.drawnsize = Glyph.Size
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unlike Paint, this does not record the glyph, so LastBitmap keeps the source image; only
    ''' the size drawn is recorded, for Size to read.
    ''' </summary>
    Private Sub SpecialPaint(ByVal Glyph As Bitmap, ByVal RegionChanged As Boolean)
        Try
            Me.bc.SetBitmap(Glyph, CByte(Me.opac * 255), RegionChanged)
            Me.drawnsize = Glyph.Size
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' AnimationFrameChanged is raised before the position advances, so handlers see the previous
    ''' frame index. When animating is False, the timer stops here instead.
    ''' </summary>
    Private Sub AniTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AniTimer.Tick
        If Me.animating = True Then
            RaiseEvent AnimationFrameChanged()
            ' PlayForever wraps around: with 4 glyphs, successive ticks paint indices 1, 2, 3, 0,
            ' 1 and so on.
            If Me.atype = AnimationType.PlayForever Then
                Me.aniPOS += 1
                If Me.aniPOS > Me.aniGlyphs.Count - 1 Then
                    Me.aniPOS = 0
                End If
                Try
                    ' Copying the glyph keeps the overlay from being drawn into the GlyphList's
                    ' own bitmap.
                    Dim bit As New Bitmap(Me.aniGlyphs(Me.aniPOS))
                    Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bit)
                    Try
                        g.DrawImage(Me.AnimationOverlay, New Rectangle(0, 0, bit.Width, bit.Height))
                    Catch ex As Exception

                    End Try
                    Me.Paint(bit, False)
                    g.Dispose()
                Catch ex As Exception
                    ' Any failure while building or painting the frame is rethrown with the
                    ' position and the glyph count.
                    Throw New Exception(Me.aniPOS & " " & Me.aniGlyphs.Count)
                End Try
            Else
                ' With 3 glyphs starting from 0, ticks paint indices 1 and 2, and the third tick
                ' reaches 3 and stops.
                Me.aniPOS += 1
                ' A one-time animation stops after its last glyph, which stays on screen, and the
                ' position is reset for the next run. A position already past a shorter list, left
                ' by an earlier animation, stops it too.
                If Me.aniPOS >= Me.aniGlyphs.Count Then
                    Me.AniTimer.Stop()
                    Me.aniPOS = 0
                    Me.animating = False
                Else
                    Dim bit As New Bitmap(Me.aniGlyphs(Me.aniPOS))
                    Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bit)
                    Try
                        g.DrawImage(Me.AnimationOverlay, New Rectangle(0, 0, bit.Width, bit.Height))
                    Catch ex As Exception

                    End Try
                    Paint(bit, False)
                    g.Dispose()
                    Me.Paint(bit, False)
                End If
            End If
        Else
            Me.AniTimer.Stop()
        End If
    End Sub

    Public Property Size() As Size
        Get
            ' The size of the bitmap last drawn, which after a resize is the tiled size rather
            ' than the size of LastBitmap.
            Return Me.drawnsize
        End Get
        Set(ByVal Value As Size)
            ' Tiles from LastBitmap, which SpecialPaint does not replace, so repeated resizes
            ' always start from the last painted glyph rather than from an earlier tiled copy.
            Dim bit As Bitmap = Functions.SafeTile(Me.LastBitmap, Value)

            ' RegionChanged is True because a new size changes the shape. The tiled copy is not
            ' kept once it is drawn.
            Me.SpecialPaint(bit, True)
            bit.Dispose()
        End Set
    End Property

    Public ReadOnly Property IsAnimating() As Boolean
        Get
            Return Me.animating
        End Get
    End Property

    ''' <summary>
    ''' Clearing the flag lets AniTimer_Tick stop the timer on its next tick, and the frame on
    ''' screen stays. The position resets to 0 for the next animation.
    ''' </summary>
    Public Sub StopAnimation(ByVal NewGlyph As Bitmap, ByVal RegionChanged As Boolean)
        Me.animating = False
        Me.aniPOS = 0
    End Sub

    ''' <summary>
    ''' aniPOS is not reset here, so a new animation continues from the current position. The
    ''' Windows Forms Timer rejects an interval below 1 with an exception.
    ''' </summary>
    Public Sub SetAnimation(ByVal Glyphs As GlyphList, ByVal Interval As Integer, ByVal Type As AnimationType)
        Me.AniTimer.Interval = Interval
        Me.animating = True
        Me.aniGlyphs = Glyphs
        Me.atype = Type
        Me.AniTimer.Start()
    End Sub


    Public Property Parent() As BlendForm
        Get
            Return Me.iparent
        End Get
        Set(ByVal Value As BlendForm)
            If Me.parentset = True Then
                Throw New System.ApplicationException("a BlendControl's Parent cannot be changed once it has been set.")
            Else
                ' The control joins the parent's Children before its location is computed, and it
                ' is then placed at the parent's top-left corner.
                Value.Children.Add(Me)
                Me.iparent = Value
                Me.parentset = True

                Me.Location = New Point(0, 0)
            End If
        End Set
    End Property

    Public Sub SendToBack()
        ' If either window fails to move, the exception is swallowed and SentToBack is not raised;
        ' the other z-order methods below behave the same way.
        Try
            Me.api.iSendToBack(Me.bc)
            Me.bc.HitTest.SendToBack()
            RaiseEvent SentToBack()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub BringToFront()
        Try
            Me.api.iBringToFront(Me.bc)
            Me.bc.HitTest.BringToFront()
            RaiseEvent BroughtToFront()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub BringForward()
        Try
            ' Both windows are moved through the Win32 wrapper here, while BringToFront and
            ' SendToBack use the hit-test control's own method for it.
            Me.api.iBringForward(Me.bc)
            Me.api.iBringForward(Me.bc.HitTest)
            RaiseEvent BroughtForward()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub SendBackward()
        Try
            Me.api.iSendBackward(Me.bc)
            Me.api.iSendBackward(Me.bc.HitTest)
            RaiseEvent SentBackward()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Converts parent-relative to screen coordinates: (10,20) with the parent at (300,200) gives
    ''' (310,220).
    ''' </summary>
    Private Function convertloc(ByVal loc As Point) As Point
        Return loc + Me.iparent.Location
    End Function

    Public Property Location() As System.Drawing.Point
        Get
            ' Until Location has been set, the value is computed from the window's screen position
            ' minus the parent's; after that, the cached value is returned.
            If Me.usecachedlocation = False Then
                Return Me.bc.Location - Me.iparent.Location
            Else
                Return Me.cachedlocation
            End If
        End Get
        Set(ByVal Value As System.Drawing.Point)
            Me.cachedlocation = Value
            Me.usecachedlocation = True

            Dim newloc As Point = convertloc(Value)
            ' Negative coordinates are cached and reported by the getter, but the window is not
            ' moved.
            If Value.X < 0 Or Value.Y < 0 Then

            Else
                Me.bc.Location = newloc
                Me.bc.UpdateLocation()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works in screen coordinates on the drawn window only and bypasses the cache, so after a
    ''' Location assignment the Location getter still returns the cached value.
    ''' </summary>
    Public Property DesktopLocation() As System.Drawing.Point
        Get
            Return Me.bc.Location
        End Get
        Set(ByVal Value As System.Drawing.Point)
            Me.bc.Location = Value
        End Set
    End Property

    Public Function FromHandle(ByVal HWnd As IntPtr) As BlendControl
        ' Only bc is replaced; hitevents still refers to the earlier hit-test control. CType
        ' throws when the handle does not belong to a BlendControlBase.
        Me.bc = CType(Windows.Forms.Control.FromHandle(HWnd), BlendControlBase)
        Return Me
    End Function

    Public ReadOnly Property HWnd()
        Get
            ' Handle of the drawn window; BaseHWnd below is the handle of the hit-test window.
            Return Me.bc.Handle
        End Get
    End Property

    Public ReadOnly Property BaseHWnd()
        Get
            Return Me.hitevents.Handle
        End Get
    End Property

    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Event DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Event DragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Event MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Protected Sub OnClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles hitevents.Click
        ' These handlers re-raise the hit-test control's events unchanged, with that control as
        ' the sender.
        RaiseEvent Click(sender, e)
    End Sub

    Protected Sub OnDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles hitevents.DragDrop
        RaiseEvent DragDrop(sender, e)
    End Sub

    Protected Sub OnDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles hitevents.DragEnter
        RaiseEvent DragEnter(sender, e)
    End Sub

    Protected Sub OnDragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles hitevents.DragLeave
        RaiseEvent DragLeave(sender, e)
    End Sub

    Protected Sub OnDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles hitevents.DragOver
        RaiseEvent DragOver(sender, e)
    End Sub

    Protected Sub OnMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles hitevents.MouseClick
        RaiseEvent MouseClick(sender, e)
    End Sub

    Protected Sub OnMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles hitevents.MouseDoubleClick
        RaiseEvent MouseDoubleClick(sender, e)
    End Sub

    Protected Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles hitevents.MouseDown
        RaiseEvent MouseDown(sender, e)
    End Sub

    Protected Sub OnMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles hitevents.MouseEnter
        RaiseEvent MouseEnter(sender, e)
    End Sub

    Protected Sub OnMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles hitevents.MouseLeave
        RaiseEvent MouseLeave(sender, e)
    End Sub

    Protected Sub OnMouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles hitevents.MouseHover
        RaiseEvent MouseHover(sender, e)
    End Sub

    Protected Sub OnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles hitevents.MouseMove
        RaiseEvent MouseMove(sender, e)
    End Sub

    Protected Sub OnMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles hitevents.MouseUp
        RaiseEvent MouseUp(sender, e)
    End Sub

    Protected Sub OnMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles hitevents.MouseWheel
        RaiseEvent MouseWheel(sender, e)
    End Sub

    ''' <summary>
    ''' KeyDown is raised from bc's KeyDown in bf_keydown, not from the hit-test control.
    ''' </summary>
    Protected Sub OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles hitevents.KeyDown
    End Sub

    Protected Sub bf_keydown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles bc.KeyDown
        ' This matches Alt+F4 with no other modifier. The key press is suppressed before KeyDown
        ' is re-raised, so listeners see SuppressKeyPress already set.
        If e.KeyData = (Keys.Alt Or Keys.F4) Then
            e.SuppressKeyPress = True
        End If
        RaiseEvent KeyDown(sender, e)
    End Sub

    Public Property MouseTransparent() As Boolean
        Get
            Return Me.imousetransparent
        End Get
        Set(ByVal Value As Boolean)
            ' Hiding the hit-test window lets clicks pass through to whatever lies beneath; Show
            ' keeps it hidden while this flag is on.
            Me.imousetransparent = Value
            If Value = True Then
                Try
                    Me.hitevents.Visible = False
                Catch ex As Exception

                End Try
            Else
                Try
                    Me.hitevents.Visible = True
                Catch ex As Exception

                End Try
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property SubType() As String
        Get
            ' Type name of this BlendObject kind.
            Return "BlendControl"
        End Get
    End Property

    Protected Sub OnKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles hitevents.KeyUp
        RaiseEvent KeyUp(sender, e)
    End Sub

    Public Sub Dispose()
        ' The timers are disposed first, so no drag or animation tick runs against windows that
        ' are already gone.
        Me.tim.Dispose()
        Me.AniTimer.Dispose()
        Me.hitevents.Dispose()
        Me.bc.Dispose()
        Me.bc.Close()
        Me.Finalize()
    End Sub

    Public Property Focused()
        Get
            Return Me.hitevents.Focused()
        End Get
        Set(ByVal Value)
            ' Setting True focuses the hit-test control. If the focus state then matches the
            ' value, the parent is not told; it is told only when the two still differ, such as
            ' when setting False while focused.
            If Value = True And Me.hitevents.Focused() = False Then Me.hitevents.Focus()
            If Value = Me.hitevents.Focused() Then Exit Property
            Me.iparent.UpdateChildrenFocus(Me, Value)
        End Set
    End Property

    Public Event ParentChanged()

    Public ReadOnly Property LastBitmap() As Bitmap
        Get
            ' The glyph given to the last successful Paint, which includes animation frames; it is
            ' Nothing before any paint.
            Return Me.bit
        End Get
    End Property
End Class
