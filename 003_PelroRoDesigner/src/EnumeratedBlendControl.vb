' Three designer wrappers share one pattern. Each constructor attaches Form1's shared context menu
' to the underlying window and adds the instance to Form1.ComboBox1, whose entry text comes from
' the overridden ToString. Dragging works by polling: MouseDown records the control location and
' the screen cursor, then starts a timer. Each tick repositions the control by how far the cursor
' has moved and reselects it on Form1, and MouseUp stops the timer. Arrow keys nudge a focused
' control by one pixel, and setting locked to True blocks both kinds of move while ticks still
' reselect.
Imports PelroRo.BlendControl
Imports PelroRo

Public Class EnumeratedControlHost
    Inherits WindowsControlHost

    ''' <summary>
    ''' Control location and screen cursor captured at MouseDown; every drag position is measured
    ''' from this pair.
    ''' </summary>
    Private oldloc As Point, oldcur As Point
    Private WithEvents tim As New Timer
    ''' <summary>
    ''' When True, neither the arrow keys nor the drag tick change Location.
    ''' </summary>
    Public locked As Boolean = False
    Public Sub New()
        ' A 1 ms interval asks the timer to tick as often as it can, so the control keeps up with
        ' the cursor.
        tim.Interval = 1
        ' The host's window handle is resolved back to its managed Form so the shared designer
        ' context menu can be attached to it.
        DirectCast(Control.FromHandle(CType(Me.HWnd, IntPtr)), Form).ContextMenuStrip = Form1.ContextMenuStrip1
        ' The combo box shows items through ToString, so this entry reads "Rect[" followed by the
        ' handle.
        Form1.ComboBox1.Items.Add(Me)
    End Sub
    Public Overrides Function ToString() As String
        Return "Rect[" + Me.HWnd.ToString + "]"
    End Function
    ''' <summary>
    ''' Moves happen on KeyUp, so holding an arrow key gives one pixel per release rather than
    ''' repeating.
    ''' </summary>
    Private Sub EnumeratedControlHost_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If Me.Focused = True And locked = False Then
            If e.KeyCode = Keys.Left Then
                Me.Location = New Point(Me.Location.X - 1, Me.Location.Y)
            End If
            If e.KeyCode = Keys.Down Then
                Me.Location = New Point(Me.Location.X, Me.Location.Y + 1)
            End If
            If e.KeyCode = Keys.Right Then
                Me.Location = New Point(Me.Location.X + 1, Me.Location.Y)
            End If
            If e.KeyCode = Keys.Up Then
                Me.Location = New Point(Me.Location.X, Me.Location.Y - 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Location is saved before LoseFocus, so the drag starts from where the control was when
    ''' pressed.
    ''' </summary>
    Private Sub EnumeratedControlHost_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Form1.SelectRECT(Me)
        oldloc = Me.Location
        ' Cursor on its own is the host's Cursor property, typed Object; the screen cursor is
        ' named in full so the sums below are bound at compile time.
        oldcur = Windows.Forms.Cursor.Position
        Form1.LoseFocus()
        tim.Start()
    End Sub
    ''' <summary>
    ''' Worked example: pressed at location (100,50) with cursor (400,300); with the cursor now at
    ''' (410,295), (100,50) - (400,300) + (410,295) = (110,45), a move of 10 right and 5 up.
    ''' </summary>
    Private Sub tim_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tim.Tick
        If locked = False Then
            ' Recomputed from the MouseDown snapshot on each tick rather than accumulated, so a
            ' missed tick causes no drift.
            Me.Location = oldloc - oldcur + Windows.Forms.Cursor.Position
        End If
        ' Runs even when locked, so Form1 keeps this control selected for the whole hold.
        Form1.SelectRECT(Me)
    End Sub
    ''' <summary>
    ''' Without this the timer would keep moving the control after the button is released.
    ''' </summary>
    Private Sub EnumeratedControlHost_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        tim.Stop()
    End Sub
End Class
Public Class ELabel
    Inherits Controls.BlendLabel
    Private oldloc As Point, oldcur As Point
    Private WithEvents tim As New Timer
    ''' <summary>
    ''' Field initializers run before the constructor body, so this default is replaced by the
    ''' constructor string.
    ''' </summary>
    Public imgfile As String = "NullImg"
    Public locked As Boolean = False
    ''' <summary>
    ''' The one string serves as both the shown Text and imgfile.
    ''' </summary>
    Public Sub New(ByVal str As String)
        Text = str

        tim.Interval = 1
        imgfile = str
        ' Here BaseHWnd resolves to a UserControl rather than a Form, and that UserControl
        ' receives the shared context menu.
        DirectCast(Control.FromHandle(CType(Me.BaseHWnd, IntPtr)), UserControl).ContextMenuStrip = Form1.ContextMenuStrip1
        Form1.ComboBox1.Items.Add(Me)
    End Sub
    Public Overrides Function ToString() As String
        Return "Label." + Text
    End Function
    Private Sub ELabel_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If Me.Focused = True And locked = False Then
            If e.KeyCode = Keys.Left Then
                Me.Location = New Point(Me.Location.X - 1, Me.Location.Y)
            End If
            If e.KeyCode = Keys.Down Then
                Me.Location = New Point(Me.Location.X, Me.Location.Y + 1)
            End If
            If e.KeyCode = Keys.Right Then
                Me.Location = New Point(Me.Location.X + 1, Me.Location.Y)
            End If
            If e.KeyCode = Keys.Up Then
                Me.Location = New Point(Me.Location.X, Me.Location.Y - 1)
            End If
        Else
            Me.Focused = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the host, LoseFocus runs before the location and cursor are saved.
    ''' </summary>
    Private Sub ELabel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Form1.SelectLabel(Me)
        Form1.LoseFocus()
        oldloc = Me.Location
        oldcur = Cursor.Position
        tim.Start()
    End Sub
    Private Sub tim_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tim.Tick
        If locked = False Then
            ' Same offset drag as the host: the saved location plus the cursor travel since
            ' MouseDown.
            Me.Location = oldloc - oldcur + Cursor.Position
        End If
        Form1.SelectLabel(Me)
    End Sub
    Private Sub ELabel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        tim.Stop()
    End Sub

    Private Sub ELabel_TextChanged() Handles Me.TextChanged

    End Sub
End Class
Public Class EnumeratedBlendControl
    Inherits PelroRo.BlendControl
    Private oldloc As Point, oldcur As Point
    Private WithEvents tim As New Timer
    ''' <summary>
    ''' Holds the constructor string, which ToString shows after "Glyph." in the combo box.
    ''' </summary>
    Public imgfile As String = "NullImg"
    Public locked As Boolean = False
    Public Sub New(ByVal str As String)
        tim.Interval = 1
        imgfile = str
        DirectCast(Control.FromHandle(CType(Me.BaseHWnd, IntPtr)), UserControl).ContextMenuStrip = Form1.ContextMenuStrip1
        Form1.ComboBox1.Items.Add(Me)
    End Sub
    Public Overrides Function ToString() As String
        Return "Glyph." + imgfile
    End Function
    Private Sub EnumeratedBlendControl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If Me.Focused = True And locked = False Then
            If e.KeyCode = Keys.Left Then
                Me.Location = New Point(Me.Location.X - 1, Me.Location.Y)
            End If
            If e.KeyCode = Keys.Down Then
                Me.Location = New Point(Me.Location.X, Me.Location.Y + 1)
            End If
            If e.KeyCode = Keys.Right Then
                Me.Location = New Point(Me.Location.X + 1, Me.Location.Y)
            End If
            If e.KeyCode = Keys.Up Then
                Me.Location = New Point(Me.Location.X, Me.Location.Y - 1)
            End If
        Else
            Me.Focused = True
        End If
    End Sub
    Private Sub EnumeratedBlendControl_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Form1.SelectBlendControl(Me)
        Form1.LoseFocus()
        oldloc = Me.Location
        oldcur = Cursor.Position
        tim.Start()
    End Sub
    Private Sub tim_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tim.Tick
        If locked = False Then
            ' Same drag arithmetic as the host tick.
            Me.Location = oldloc - oldcur + Cursor.Position
        End If
        Form1.SelectBlendControl(Me)
    End Sub
    Private Sub EnumeratedBlendControl_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        tim.Stop()
    End Sub
End Class
