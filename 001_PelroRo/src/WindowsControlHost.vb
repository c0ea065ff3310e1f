''' <summary>
''' Presents a borderless WinForms Form that stays out of the taskbar as a child object of a
''' BlendForm, exposing the form's size, colors, opacity, controls and input events through members
''' that shadow BlendObject's. Location is relative to the parent, found by adding or subtracting
''' the parent's screen location, while DesktopLocation uses raw screen coordinates. Parent must be
''' assigned once before Location, Focused or drag handling are used, since those read it. Z-order
''' calls first adjust the window's click-through style and then go through the Win32 helper. When
''' the host is a parent drag handle, a timer started on mouse down moves the parent with the cursor
''' until mouse up.
''' </summary>
Public Class WindowsControlHost
    Inherits BlendObject
    ''' <summary>
    ''' Every visual member reads or writes this form directly, and its WithEvents Handles clauses
    ''' drive the event forwarding at the end of the class.
    ''' </summary>
    Private WithEvents wc As System.Windows.Forms.Form
    Private WithEvents iparent As BlendForm
    Private WithEvents api As Win32
    Private opac As Double
    Private bit As Bitmap
    ''' <summary>
    ''' Parent location and cursor position captured at mouse down; each tick moves the parent by
    ''' the cursor's offset from oldcur.
    ''' </summary>
    Private oldloc, oldcur As Point
    ''' <summary>
    ''' Gates both mouse handlers and the tick; turning it off during a drag leaves the timer
    ''' running, but each tick then does nothing.
    ''' </summary>
    Private isdh As Boolean
    Private WithEvents tim As System.Windows.Forms.Timer
    Private ihidden As Boolean
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal HWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal HWnd As IntPtr, ByVal nIndex As Integer) As Integer
    Private Const GWL_EXSTYLE As Integer = -20

    Private autotrans As Boolean

    Private iscreated As Boolean
    Private firstshow As Boolean

    ''' <summary>
    ''' startopac starts at 1, so the first Show makes the form fully opaque unless StartingOpacity
    ''' is changed first. MouseDown and MouseUp are wired here as well as by Handles clauses, so
    ''' each press runs both the drag logic and the forwarded event.
    ''' </summary>
    Public Sub New()
        wc = New System.Windows.Forms.Form
        wc.FormBorderStyle = FormBorderStyle.None
        wc.ShowInTaskbar = False
        api = New Win32
        tim = New System.Windows.Forms.Timer
        Type = ObjectType.WindowsControlHost
        firstshow = True
        startopac = 1
        AddHandler wc.MouseDown, AddressOf wc_MouseDown
        AddHandler wc.MouseUp, AddressOf wc_MouseUp
    End Sub


    Public Overrides ReadOnly Property SubType() As String
        Get
            Return "WindowsControlHost"
        End Get
    End Property

    Public Event SentBackward()
    Public Event BroughtForward()
    Public Event SentToBack()
    Public Event BroughtToFront()

    Private parentset As Boolean

    ''' <summary>
    ''' Applied only on the first Show; changing it afterwards has no effect, so use Opacity
    ''' instead.
    ''' </summary>
    Public Property StartingOpacity As Double
        Get
            Return startopac
        End Get
        Set(value As Double)
            startopac = value
        End Set
    End Property


    Private startopac As Double


    ''' <summary>
    ''' Setting runs Show or Hide even when the state is unchanged, so OnShow or OnHide is raised
    ''' again.
    ''' </summary>
    Public Shadows Property Hidden As Boolean
        Get
            Return ihidden
        End Get
        Set(value As Boolean)
            ihidden = value
            If Not ihidden Then
                Me.Show()
            Else
                Me.Hide()
            End If
        End Set
    End Property


    ''' <summary>
    ''' The value is converted late-bound to a Cursor, so anything else fails when assigned.
    ''' </summary>
    Public Shadows Property Cursor() As Object
        Get
            Return wc.Cursor
        End Get
        Set(ByVal value As Object)
            wc.Cursor = value
        End Set
    End Property

    Private cachedlocation As Point
    Private usecachedlocation As Boolean
    Private istransparent As Boolean
    ''' <summary>
    ''' WS_EX_TRANSPARENT lets mouse input pass through to windows below. istransparent makes
    ''' repeated calls with the same value no-ops. Reading HWnd creates the window handle if it does
    ''' not exist yet.
    ''' </summary>
    Public Sub SetMouseTransparent(ByVal IsInvisibleToMouseEvents As Boolean)
        If IsInvisibleToMouseEvents And istransparent = False Then

            SetWindowLong(HWnd, GWL_EXSTYLE, GetWindowLong(HWnd, GWL_EXSTYLE) Or Win32.WindowStyles.WS_EX_TRANSPARENT)
            istransparent = True
        ElseIf IsInvisibleToMouseEvents = False And istransparent = True Then
            ' Only False clears it, and only while istransparent is True, which is set only after
            ' this class ORs the bit in, so subtracting removes exactly WS_EX_TRANSPARENT.
            SetWindowLong(HWnd, GWL_EXSTYLE, GetWindowLong(HWnd, GWL_EXSTYLE) - Win32.WindowStyles.WS_EX_TRANSPARENT)

            istransparent = False

        End If


    End Sub


    ''' <summary>
    ''' Read only by the four z-order methods; setting it does not change the window style by
    ''' itself.
    ''' </summary>
    Public Shadows Property AutomaticMouseTransparency As Boolean

        Set(ByVal value As Boolean)
            autotrans = value
        End Set
        Get
            Return autotrans
        End Get
    End Property


    ''' <summary>
    ''' Example: the parent is at (200,100) and the press is at (250,120); when the cursor reaches
    ''' (260,125), the parent moves to (210,105).
    ''' </summary>
    Private Sub tim_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tim.Tick
        If isdh Then
            Parent.Location = (oldloc - oldcur) + System.Windows.Forms.Cursor.Position
        End If
    End Sub
    Public Shadows Sub Dispose()
        wc.Dispose()
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' The origin is captured at the press, so each tick measures the offset from the press, not
    ''' from the previous tick.
    ''' </summary>
    Private Sub wc_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If isdh = True Then
            tim.Interval = 3
            oldloc = Parent.Location
            oldcur = System.Windows.Forms.Cursor.Position

            tim.Start()

        End If
    End Sub

    ''' <summary>
    ''' The parent stays where the last tick put it.
    ''' </summary>
    Private Sub wc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If isdh = True Then
            tim.Stop()
        End If

    End Sub

    Public Shadows Property IsParentDragHandle() As Boolean
        Get
            Return isdh


        End Get
        Set(ByVal value As Boolean)
            isdh = value

        End Set
    End Property

    ''' <summary>
    ''' A value set before the first Show is overwritten by StartingOpacity when that Show runs.
    ''' </summary>
    Public Shadows Property Opacity() As System.Double
        Get
            Return wc.Opacity
        End Get
        Set(ByVal value As System.Double)
            wc.Opacity = value
        End Set
    End Property

    Public Shadows Property TransparencyKey() As System.Drawing.Color
        Get
            Return wc.TransparencyKey
        End Get
        Set(ByVal value As System.Drawing.Color)
            wc.TransparencyKey = value
        End Set
    End Property

    Public Shadows Property BackColor() As System.Drawing.Color
        Get
            Return wc.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            wc.BackColor = value
        End Set
    End Property
    Public Shadows Property Size() As System.Drawing.Size
        Get
            Return wc.Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            wc.Size = value
        End Set
    End Property

    ''' <summary>
    ''' Opacity is reset only on the first call, so later calls keep whatever Opacity was set
    ''' meanwhile.
    ''' </summary>
    Public Shadows Sub Show()
        ihidden = False
        If firstshow Then
            firstshow = False

            wc.Opacity = startopac

        End If


        wc.Show()
        RaiseEvent OnShow()

    End Sub
    Public Event OnShow()
    Public Event OnHide()
    ''' <summary>
    ''' Leaves firstshow alone, so hiding before the first Show still lets that Show apply
    ''' StartingOpacity.
    ''' </summary>
    Public Shadows Sub Hide()
        wc.Visible = False
        ihidden = True
        RaiseEvent OnHide()

    End Sub
    ''' <summary>
    ''' Refresh invalidates the form and repaints it at once.
    ''' </summary>
    Public Shadows Sub Paint()
        wc.Refresh()
    End Sub
    ''' <summary>
    ''' Controls added here become children of the hosted form.
    ''' </summary>
    Public Shadows ReadOnly Property Controls() As System.Windows.Forms.Control.ControlCollection
        Get
            Return wc.Controls
        End Get
    End Property

    ''' <summary>
    ''' Assignable once; a second assignment throws ApplicationException, and Nothing fails at
    ''' value.Children. The host joins the parent's Children before the field is stored.
    ''' </summary>
    Public Shadows Property Parent() As BlendForm

        Get
            Return iparent
        End Get
        Set(ByVal value As BlendForm)


            If (parentset) Then Throw New ApplicationException("a WindowsControlHost's Parent cannot be changed once it has been set.")

            value.Children.Add(Me)
            iparent = value

            parentset = True

        End Set
    End Property
    ''' <summary>
    ''' With automatic transparency, a window sent back becomes click-through. Exceptions are
    ''' swallowed, so on failure the event is not raised, but any style change already made stays.
    ''' </summary>
    Public Shadows Sub SendToBack()
        Try

            If (autotrans) Then
                SetMouseTransparent(True)
            Else
                SetMouseTransparent(False)
            End If
            api.iSendToBack(wc)
            RaiseEvent SentToBack()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' With automatic transparency, a window brought to the front receives the mouse again; a
    ''' failure is swallowed as in SendToBack.
    ''' </summary>
    Public Shadows Sub BringToFront()
        Try
            If (autotrans) Then
                SetMouseTransparent(False)
            Else
                SetMouseTransparent(True)
            End If
            api.iBringToFront(wc)
            RaiseEvent BroughtToFront()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same transparency choice as BringToFront, but it moves the window by one z-order step.
    ''' </summary>
    Public Shadows Sub BringForward()
        Try
            If (autotrans) Then
                SetMouseTransparent(False)
            Else
                SetMouseTransparent(True)
            End If
            api.iBringForward(wc)
            RaiseEvent BroughtForward()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same transparency choice as SendToBack, but it moves the window by one z-order step.
    ''' </summary>
    Public Shadows Sub SendBackward()
        Try
            If (autotrans) Then
                SetMouseTransparent(True)
            Else
                SetMouseTransparent(False)
            End If
            api.iSendBackward(wc)
            RaiseEvent SentBackward()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Turns a parent-relative point into screen coordinates.
    ''' </summary>
    Private Function convertloc(ByVal loc As Point) As Point
        Return loc + iparent.Location
    End Function

    ''' <summary>
    ''' Example: with the parent at (100,50), setting (20,30) puts the form at (120,80). After the
    ''' first set, the getter returns the cached value and no longer reads the form.
    ''' </summary>
    Public Shadows Property Location() As System.Drawing.Point
        Get
            If usecachedlocation = False Then
                Return wc.Location - iparent.Location
            Else
                Return cachedlocation
            End If
        End Get
        Set(ByVal value As System.Drawing.Point)
            cachedlocation = value

            usecachedlocation = True
            Dim p As Point = convertloc(value)

            ' Negative coordinates are cached and reported by the getter, but the window is not
            ' moved.
            If value.X < 0 Or value.Y < 0 Then
            Else
                wc.Location = p
            End If
        End Set
    End Property
    ''' <summary>
    ''' Screen coordinates; setting this does not update the cache, so Location keeps reporting its
    ''' last set value.
    ''' </summary>
    Public Shadows Property DesktopLocation As Point
        Get
            Return wc.Location
        End Get
        Set(value As Point)
            wc.Location = value
        End Set
    End Property

    ''' <summary>
    ''' WithEvents reassignment moves the Handles-clause forwarding to the form that owns the
    ''' handle; Me is returned so calls can be chained.
    ''' </summary>
    Public Function FromHandle(ByVal HWnd As System.IntPtr) As WindowsControlHost
        wc = System.Windows.Forms.Control.FromHandle(HWnd)

        Return Me


    End Function

    Public ReadOnly Property HWnd() As Object
        Get
            Return wc.Handle
        End Get
    End Property
    ''' <summary>
    ''' If focusing brings wc.Focused in line with the value, nothing more happens. Otherwise, for
    ''' example when setting False on a focused form, the parent is asked through
    ''' UpdateChildrenFocus.
    ''' </summary>
    Public Shadows Property Focused() As Object
        Set(ByVal value As Object)

            If value = True And wc.Focused = False Then
                wc.Focus()
            End If
            If value = wc.Focused Then

            Else
                iparent.UpdateChildrenFocus(Me, value)

            End If

        End Set
        Get
            Return wc.Focused
        End Get
    End Property
    ''' <summary>
    ''' Reflects the last SetMouseTransparent change and does not reread the window style.
    ''' </summary>
    Public Shadows ReadOnly Property IsMouseTransparent() As Boolean
        Get
            Return istransparent

        End Get
    End Property
    Public Event ParentChanged()



    'Control


    Public Shadows Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Shadows Event DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Shadows Event DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Shadows Event DragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Shadows Event DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Shadows Event MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Shadows Event MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Shadows Event MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Shadows Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Shadows Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    ''' <summary>
    ''' Each forwarder passes the form as sender, not this host, so subscribers comparing sender to
    ''' the host will not match.
    ''' </summary>
    Private Sub OnClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles wc.Click

        RaiseEvent Click(sender, e)
    End Sub
    Private Sub OnDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles wc.DragDrop

        RaiseEvent DragDrop(sender, e)

    End Sub


    Private Sub OnDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles wc.DragEnter

        RaiseEvent DragEnter(sender, e)
    End Sub
    Private Sub OnDragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles wc.DragLeave

        RaiseEvent DragLeave(sender, e)
    End Sub
    Private Sub OnDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles wc.DragOver

        RaiseEvent DragOver(sender, e)
    End Sub
    Private Sub OnMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles wc.MouseClick

        RaiseEvent MouseClick(sender, e)

    End Sub
    Private Sub OnMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles wc.MouseDoubleClick


        RaiseEvent MouseDoubleClick(sender, e)
    End Sub
    ''' <summary>
    ''' Runs alongside wc_MouseDown, so the drag starts before subscribers see the press.
    ''' </summary>
    Private Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles wc.MouseDown

        RaiseEvent MouseDown(sender, e)
    End Sub
    Private Sub OnMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles wc.MouseEnter
        RaiseEvent MouseEnter(sender, e)
    End Sub
    Private Sub OnMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles wc.MouseLeave

        RaiseEvent MouseLeave(sender, e)
    End Sub
    Private Sub OnMouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles wc.MouseHover
        RaiseEvent MouseHover(sender, e)

    End Sub
    Private Sub OnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles wc.MouseMove
        RaiseEvent MouseMove(sender, e)
    End Sub
    Private Sub OnMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles wc.MouseUp


        RaiseEvent MouseUp(sender, e)

    End Sub
    Private Sub OnMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles wc.MouseWheel


        RaiseEvent MouseWheel(sender, e)

    End Sub
    ''' <summary>
    ''' Key events reach the form only when it has focus itself, not when a child control on it has
    ''' focus, unless the form previews keys.
    ''' </summary>
    Private Sub OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles wc.KeyDown
        RaiseEvent KeyDown(sender, e)

    End Sub
    Private Sub OnKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles wc.KeyUp
        RaiseEvent KeyUp(sender, e)

    End Sub

End Class
