''' <summary>
''' Wraps a BlendFormBase window that shows a bitmap, passing most properties, methods and input
''' events through to it, and keeps a collection of child windows that are shown, hidden, moved,
''' faded and closed with it. The current bitmap is held in bit: the constructor stores the Glyph,
''' Paint replaces it, and Size, Opacity and the first Show repaint bf from it through SetBitmap.
''' Opacity is kept as a fraction in opac and is turned into a 0-255 byte only when painting, while
''' StartingOpacity stores its value already scaled for the first Show. Children added to or removed
''' from the collection become or stop being owned forms of bf, and their positions follow the
''' form's Location as offsets. When Draggable is on, a left mouse press starts a 10 ms timer that
''' moves the form and its children with the cursor until the mouse is released.
''' </summary>
Public Class BlendForm
#Region "API Exposed Commands"
    ''' <summary>
    ''' Overridable and typed As Object; this class reports the fixed string "BlendForm" so that a
    ''' derived class can report its own kind.
    ''' </summary>
    Public Overridable ReadOnly Property SubType() As Object
        Get
            Return "BlendForm"
        End Get
    End Property
    ''' <summary>
    ''' Closes every child before bf. Each child's window is looked up by its handle through
    ''' Control.FromHandle and assigned to a Form, so this expects each child handle to belong to a
    ''' Form.
    ''' </summary>
    Public Sub Close()
        For Each Child As BlendObject In Children
            If Child.Type = ObjectType.BlendControl Then
                Dim F As Form = Control.FromHandle(Child.BlendControl.HWnd)
                F.Close()
            End If
            If Child.Type = ObjectType.WindowsControlHost Then
                Dim F As Form = Control.FromHandle(Child.WindowsControlHost.HWnd)
                F.Close()
            End If
        Next
        bf.Close()
    End Sub
    ''' <summary>
    ''' Returns whichever bitmap was stored last: the constructor's Glyph, a bitmap passed to Paint,
    ''' or the scaled copy that the Size setter makes.
    ''' </summary>
    Public ReadOnly Property LastBitmap() As Bitmap
        Get
            Return bit
        End Get
    End Property
    Public Property ShowInTaskbar() As Boolean
        Get
            Return bf.ShowInTaskbar
        End Get
        Set(ByVal value As Boolean)
            bf.ShowInTaskbar = value
        End Set
    End Property
    Public Sub Activate()
        bf.Activate()
    End Sub
    ''' <summary>
    ''' Gives every other child of the caller's own kind the opposite of IsFocused and leaves
    ''' children of the other kind untouched. For example, when a BlendControl reports IsFocused =
    ''' True, each other BlendControl gets Focused = False. The caller itself is skipped by
    ''' comparing window handles as strings.
    ''' </summary>
    Public Sub UpdateChildrenFocus(ByVal Caller As BlendObject, ByVal IsFocused As Boolean) 'Handle Focusing in Children
        Dim newfocus As Boolean
        If IsFocused = False Then
            newfocus = True
        Else
            newfocus = False
        End If
        If Caller.Type = ObjectType.BlendControl Then
            For Each Child As BlendObject In Children
                If Child.Type = ObjectType.BlendControl Then
                    If Child.BlendControl.BaseHWnd.ToString = Caller.BlendControl.BaseHWnd.ToString Then
                        Continue For
                    End If
                    Child.BlendControl.Focused = newfocus
                End If
            Next
        End If
        If Caller.Type = ObjectType.WindowsControlHost Then
            For Each Child As BlendObject In Children
                If Child.Type = ObjectType.WindowsControlHost Then
                    If Child.WindowsControlHost.HWnd.ToString = Caller.WindowsControlHost.HWnd.ToString Then
                        Continue For
                    End If
                    Child.WindowsControlHost.Focused = newfocus
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Width and Height both go through the Size setter, so changing one dimension rescales and
    ''' repaints the bitmap just as a full resize does.
    ''' </summary>
    Public Property Width() As Integer
        Get
            Return Size.Width
        End Get
        Set(ByVal value As Integer)
            Me.Size = New Size(value, Size.Height)
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return Size.Height
        End Get
        Set(ByVal value As Integer)
            Me.Size = New Size(Size.Width, value)
        End Set
    End Property
    Public Property Size() As Size
        Get
            Return bf.Size
        End Get
        Set(ByVal value As Size)
            ' Draws the current bitmap stretched onto a new bitmap of the requested size, resizes
            ' bf, then paints the copy, which Paint stores as the current bitmap. A later resize
            ' therefore scales this copy, not the original Glyph: shrinking 200x100 to 100x50 and
            ' growing back to 200x100 stretches the 100x50 image.
            Dim g As Graphics
            Dim b As New Bitmap(value.Width, value.Height)
            g = Graphics.FromImage(b)
            g.DrawImage(bit, 0, 0, value.Width, value.Height)
            bf.Size = value
            Paint(b)
            g.Dispose()
        End Set
    End Property
    ''' <summary>
    ''' Hands the bitmap to bf and keeps it as the current bitmap, which Opacity and Size reuse
    ''' whenever they repaint.
    ''' </summary>
    Public Sub Paint(ByVal Glyph As Bitmap)
        bf.SetBitmap(Glyph)
        bit = Glyph
    End Sub
    Public Sub Show()
        ' Manual placement keeps the window at whatever Location was set, rather than letting
        ' Windows Forms choose a start position.
        bf.StartPosition = FormStartPosition.Manual
        ' StartingOpacity is applied only on the first Show: startopac already holds the 0-255
        ' byte value, which is 255 unless StartingOpacity was set. Later calls do not repaint, so
        ' the form keeps whatever opacity it last had.
        If firstshow = True Then
            firstshow = False
            bf.SetBitmap(bit, CByte(startopac))
        End If
        bf.Show()
        ' Any child that is not a BlendControl is treated as a WindowsControlHost here.
        For Each Child As BlendObject In Children
            If Child.Type = ObjectType.BlendControl Then
                Child.BlendControl.Show()
            Else
                Child.WindowsControlHost.Show()
            End If
        Next
    End Sub
    ''' <summary>
    ''' When hidechildren is False, only bf is hidden and the children stay visible.
    ''' </summary>
    Public Sub Hide(ByVal hidechildren As Boolean)
        bf.Hide()
        If hidechildren Then
            For Each Child As BlendObject In Children
                If Child.Type = ObjectType.BlendControl Then
                    Child.BlendControl.Hide()
                End If
                If Child.Type = ObjectType.WindowsControlHost Then
                    Child.WindowsControlHost.Hide()
                End If
            Next
        End If
    End Sub
    Public Function PointToClient(ByVal p As Point) As Point
        Return bf.PointToClient(p)
    End Function
    Public Function PointToScreen(ByVal p As Point) As Point
        Return bf.PointToScreen(p)
    End Function
    Public Function DoDragDrop(ByVal data As Object, ByVal allowedEffects As DragDropEffects) As DragDropEffects
        Return bf.DoDragDrop(data, allowedEffects)
    End Function
#End Region
#Region "Declarations"
    ''' <summary>
    ''' bf is the real window. Most properties and all of the On handlers below pass straight
    ''' through to it, and its events are handled both by Handles clauses and by the handlers added
    ''' in the constructor.
    ''' </summary>
    Dim WithEvents bf As BlendFormBase
    ''' <summary>
    ''' These hold the form's location and the screen cursor position captured at the press that
    ''' starts a drag. The timer moves the form by how far the cursor has travelled since then.
    ''' </summary>
    Dim oldloc As Point
    Dim oldcur As Point
    Dim WithEvents chil As BlendControlCollection
    Dim imoveable As Boolean
    ''' <summary>
    ''' Opacity as a fraction, where 1 means opaque; it is multiplied by 255 whenever the bitmap is
    ''' painted.
    ''' </summary>
    Dim opac As Double
    Dim bit As Bitmap
    Dim wndstate As WindowState
    Dim firstshow As Boolean
    ''' <summary>
    ''' firstshow and startopac together make the first Show paint once at the starting opacity,
    ''' which is stored already scaled to 0-255.
    ''' </summary>
    Dim startopac As Double
#End Region
    ''' <summary>
    ''' Makes the window for Glyph. The first Show paints it at full opacity unless StartingOpacity
    ''' was set before.
    ''' </summary>
    Public Sub New(ByVal Glyph As Bitmap)
        bf = New BlendFormBase
        bf.Size = Glyph.Size
        chil = New BlendControlCollection
        ' The drag timer is created here but only starts on a left mouse press while Draggable is
        ' on.
        InternalTimer = New Timer
        bit = Glyph
        firstshow = True
        startopac = 255
        opac = 1
        ' These handlers run in addition to OnMouseDown and OnMouseUp below, so a single press
        ' both raises the public MouseDown event and may start a drag.
        AddHandler bf.MouseDown, AddressOf BlendForm_MouseDown
        AddHandler bf.MouseUp, AddressOf BlendForm_MouseUp
    End Sub
#Region "Properties"
    Public Property Cursor() As Cursor
        Get
            Return bf.Cursor
        End Get
        Set(ByVal Value As Cursor)
            bf.Cursor = Value
        End Set
    End Property
    Public Property DialogResult() As DialogResult
        Get
            Return bf.DialogResult
        End Get
        Set(ByVal Value As DialogResult)
            bf.DialogResult = Value
        End Set
    End Property
    Public Property WindowState() As WindowState
        Get
            Return wndstate
        End Get
        Set(ByVal value As WindowState)
            If value = WindowState.Normal Then
                bf.WindowState = FormWindowState.Normal
            End If
            If value = WindowState.Minimized Then
                bf.WindowState = FormWindowState.Minimized
            End If
            wndstate = value
        End Set
    End Property
    Public Property KeyPreview() As Boolean
        Get
            Return bf.KeyPreview
        End Get
        Set(ByVal Value As Boolean)
            bf.KeyPreview = Value
        End Set
    End Property
    Public Property Draggable() As Boolean
        Get
            Return imoveable
        End Get
        Set(ByVal Value As Boolean)
            imoveable = Value
        End Set
    End Property
    Public Property GlobalOpacity() As Double
        Get
            Return opac
        End Get
        Set(ByVal Value As Double)
            ' Sets this form's own Opacity, which repaints bf, then gives each child the same
            ' value. The getter returns the same fraction as Opacity.
            Opacity = Value
            For Each Child As BlendObject In Children
                If Child.Type = ObjectType.BlendControl Then
                    Child.BlendControl.Opacity = Value
                Else
                    Child.WindowsControlHost.Opacity = Value
                End If
            Next
        End Set
    End Property
    Public Property Opacity() As Double
        Get
            Return opac
        End Get
        Set(ByVal Value As Double)
            ' Expects a fraction from 0 to 1. For example, 0.5 becomes 127.5, which CByte rounds
            ' to 128; a value that scales outside 0 to 255 makes CByte throw an OverflowException.
            opac = Value
            bf.SetBitmap(bit, CByte(opac * 255))
        End Set
    End Property
    Public Property StartingOpacity() As Double
        Get
            Return startopac
        End Get
        Set(ByVal Value As Double)
            ' The value is expected as a fraction from 0 to 1 and is kept already scaled to the
            ' 0-255 byte range that Show passes on its first call, so 0.4 is stored as 102. The
            ' getter returns that scaled number, not the fraction; Opacity keeps the fraction.
            Value = Value * 255
            startopac = Value
            opac = Value / 255
        End Set
    End Property
    ''' <summary>
    ''' Has no declared type, so the handle is returned as Object.
    ''' </summary>
    Public ReadOnly Property HWnd()
        Get
            Return bf.Handle
        End Get
    End Property
    Public ReadOnly Property Children() As BlendControlCollection
        Get
            Return chil
        End Get
    End Property
    Public Property Location() As Point
        Get
            Return bf.Location
        End Get
        Set(ByVal value As Point)
            ' Each child's Location is treated as an offset from the form. With the form moved to
            ' (100, 50), a child whose Location is (10, 20) is placed at desktop position (110,
            ' 70).
            bf.Location = value
            For Each Child As BlendObject In Children
                If Child.Type = ObjectType.BlendControl Then
                    Child.BlendControl.DesktopLocation = value + Child.BlendControl.Location
                Else
                    Child.WindowsControlHost.DesktopLocation = value + Child.WindowsControlHost.Location
                End If
            Next
        End Set
    End Property
    Public Property Icon() As Icon
        Get
            Return bf.Icon
        End Get
        Set(ByVal value As Icon)
            bf.Icon = value
        End Set
    End Property
    ''' <summary>
    ''' Makes the child's window an owned form of bf, so Windows Forms keeps it in front of the form
    ''' and minimizes and closes it along with the form. The public ChildAdded event carries no
    ''' arguments.
    ''' </summary>
    Private Sub chil_ChildAdded(ByVal child As BlendObject) Handles chil.ChildAdded
        If child.Type = ObjectType.BlendControl Then
            bf.AddOwnedForm(Control.FromHandle(child.BlendControl.HWnd))
        Else
            bf.AddOwnedForm(Control.FromHandle(child.WindowsControlHost.HWnd))
        End If
        RaiseEvent ChildAdded()
    End Sub
#End Region
    'MOVING OF CONTROLS
    Private WithEvents InternalTimer As Timer
    ''' <summary>
    ''' Runs every 10 ms during a drag and moves the form, and its children through the Location
    ''' setter, by the cursor's travel since the press. With oldloc (100, 100), oldcur (150, 120)
    ''' and the cursor now at (160, 130), the form moves to (110, 110).
    ''' </summary>
    Private Sub InternalTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InternalTimer.Tick
        Me.Location = oldloc - oldcur + Cursor.Position
    End Sub
    ''' <summary>
    ''' Removes the ownership that chil_ChildAdded set up, then raises the argument-less
    ''' ChildRemoved event.
    ''' </summary>
    Private Sub chil_ChildRemoved(ByVal child As BlendObject) Handles chil.ChildRemoved
        If child.Type = ObjectType.BlendControl Then
            bf.RemoveOwnedForm(Control.FromHandle(child.BlendControl.HWnd))
        End If
        If child.Type = ObjectType.WindowsControlHost Then
            bf.RemoveOwnedForm(Control.FromHandle(child.WindowsControlHost.HWnd))
        End If
        RaiseEvent ChildRemoved()
    End Sub
    Public Property Text() As String
        Get
            Return bf.Text
        End Get
        Set(ByVal Value As String)
            bf.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Shows bf itself modally; unlike Show, neither overload shows the children.
    ''' </summary>
    Public Function ShowDialog() As DialogResult
        Return bf.ShowDialog()
    End Function
    Public Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As DialogResult
        Return bf.ShowDialog(owner)
    End Function
    Public Property TopMost() As Boolean
        Get
            Return bf.TopMost()
        End Get
        Set(ByVal Value As Boolean)
            bf.TopMost = Value
        End Set
    End Property
    Private Sub bf_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bf.LocationChanged
    End Sub
    Private Sub bf_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles bf.LocationChanged, bf.Move
    End Sub
    ''' <summary>
    ''' Each On handler raises this class's matching event again, passing bf's own sender and event
    ''' arguments unchanged.
    ''' </summary>
    Private Sub OnClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles bf.Click
        RaiseEvent Click(sender, e)
    End Sub
    Private Sub OnDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles bf.DragDrop
        RaiseEvent DragDrop(sender, e)
    End Sub
    Private Sub OnDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles bf.DragEnter
        RaiseEvent DragEnter(sender, e)
    End Sub
    Private Sub OnDragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles bf.DragLeave
        RaiseEvent DragLeave(sender, e)
    End Sub
    Private Sub OnDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles bf.DragOver
        RaiseEvent DragOver(sender, e)
    End Sub
    Private Sub OnMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bf.MouseClick
        RaiseEvent MouseClick(sender, e)
    End Sub
    Private Sub OnMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bf.MouseDoubleClick
        RaiseEvent MouseDoubleClick(sender, e)
    End Sub
    Private Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bf.MouseDown
        RaiseEvent MouseDown(sender, e)
    End Sub
    Private Sub OnMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles bf.MouseEnter
        RaiseEvent MouseEnter(sender, e)
    End Sub
    Private Sub OnMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles bf.MouseLeave
        RaiseEvent MouseLeave(sender, e)
    End Sub
    Private Sub OnMouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles bf.MouseHover
        RaiseEvent MouseHover(sender, e)
    End Sub
    Private Sub OnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bf.MouseMove
        RaiseEvent MouseMove(sender, e)
    End Sub
    Private Sub OnMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bf.MouseUp
        RaiseEvent MouseUp(sender, e)
    End Sub
    Private Sub OnMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bf.MouseWheel
        RaiseEvent MouseWheel(sender, e)
    End Sub
    Private Sub OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bf.KeyDown
        RaiseEvent KeyDown(sender, e)
    End Sub
    Private Sub OnKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bf.KeyUp
        RaiseEvent KeyUp(sender, e)
    End Sub
    Private Sub OnShow(ByVal sender As Object, ByVal e As System.EventArgs) Handles bf.Shown
        RaiseEvent Shown(sender, e)
    End Sub
#Region "Events"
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
    Public Event ChildRemoved()
    Public Event ChildAdded()
    Public Event LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Move(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Shown(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region
#Region "Drag & Drop"
    ''' <summary>
    ''' Starts a drag only for the left button while Draggable is on. The current thread's priority
    ''' is raised to Highest until MouseUp sets it back to Normal.
    ''' </summary>
    Private Sub BlendForm_MouseDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If imoveable Then
            If e.Button = MouseButtons.Left Then
                Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.Highest
                oldcur = Cursor.Position
                ' Location is read here, so the anchor for the drag is the form's position at the
                ' moment of the press.
                oldloc = Location
                InternalTimer.Interval = 10
                InternalTimer.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' While Draggable is on, releasing any mouse button stops the timer, which ends the drag.
    ''' </summary>
    Private Sub BlendForm_MouseUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If imoveable Then
            InternalTimer.Stop()
            Threading.Thread.CurrentThread.Priority = Threading.ThreadPriority.Normal
        End If
    End Sub
#End Region
End Class
