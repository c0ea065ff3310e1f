' A designer window that loads a bitmap as a BlendForm surface and places image controls, text
' labels and control hosts on it. It then edits the chosen element's position, size, stacking
' order, opacity and colours. Each add path ends in a Select routine that selects the element in
' ComboBox1, copies its location and size into the four text boxes, enables them or not by its
' locked flag, and stores it in selectedobject. The text-box handlers, the arrow-button loops and
' the menu items then act on selectedobject, usually by casting it to BlendObject and branching on
' its Type.
Imports PelroRo
Imports PelroRo.Controls
Public Class Form1
    ''' <summary>
    ''' The surface every new element is parented to. Button1 closes it before building a
    ''' replacement from the chosen image.
    ''' </summary>
    Private WithEvents frm As BlendForm
    ''' <summary>
    ''' The element the editing handlers act on, set by the Select routines. Before any selection it
    ''' is Nothing: the menu handlers return early on that, and the text-box handlers catch the
    ''' failed member access.
    ''' </summary>
    Public selectedobject As Object
    Public Sub LoseFocus()

    End Sub
    ''' <summary>
    ''' Relies on VB's implicit narrowing conversion, so it throws InvalidCastException when obj is
    ''' not that class. LockUnlockToolStripMenuItem_Click uses that exception to tell a control from
    ''' a label.
    ''' </summary>
    Public Function ObjectToEnumeratedBlendControl(ByVal obj As Object) As EnumeratedBlendControl
        Return obj
    End Function
    Public Function ObjectToEnumeratedWindowsControlHost(ByVal obj As Object) As EnumeratedControlHost
        Return obj
    End Function
    ''' <summary>
    ''' Tries the BlendForm case first. Any other object either fails that cast or is thrown out on
    ''' purpose, and both routes reach the Catch, which dispatches on Type and SubType pairs. For
    ''' example, an element with Type BlendControl and SubType "BlendLabel" goes to SelectLabel. A
    ''' pair not matched there selects nothing.
    ''' </summary>
    Public Sub ChangeSelectedObject(ByVal obj As Object)
        Try
            Dim bform As BlendForm = obj
            If bform.SubType = "BlendForm" Then
                SelectBlendForm(bform)
            Else
                Throw New ApplicationException("not a blendform")
            End If
        Catch ex As Exception
            ' This cast runs inside the Catch, so an object that is not a BlendObject raises an
            ' exception that leaves this method and reaches the caller.
            Dim blendobj As BlendObject = obj
            If blendobj.Type = ObjectType.BlendControl And blendobj.SubType = "BlendControl" Then
                SelectBlendControl(blendobj.BlendControl)
            End If
            If blendobj.Type = ObjectType.BlendControl And blendobj.SubType = "BlendLabel" Then
                SelectLabel(ObjectToLabel(blendobj))
            End If
            If blendobj.Type = ObjectType.WindowsControlHost And blendobj.SubType = "WindowsControlHost" Then
                SelectRECT(blendobj.WindowsControlHost)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' True only while a Select routine writes into the text boxes. The TextChanged handlers return
    ''' early on it, so filling the fields never writes those values back into the element.
    ''' </summary>
    Public EditingProps As Boolean = False
    ''' <summary>
    ''' Fills the fields from frm's location and size. ComboBox1, selectedobject and the enabled
    ''' state of the fields are left as they were.
    ''' </summary>
    Public Sub SelectBlendForm(ByVal bf As BlendForm)
        EditingProps = True
        ' The field mapping used throughout is TextBox1 for X, TextBox2 for Y, TextBox4 for width
        ' and TextBox3 for height.
        TextBox1.Text = frm.Location.X
        TextBox2.Text = frm.Location.Y
        TextBox4.Text = frm.Size.Width
        TextBox3.Text = frm.Size.Height
        EditingProps = False
    End Sub
    ''' <summary>
    ''' Setting SelectedItem to an item already in ComboBox1's list raises SelectedIndexChanged,
    ''' which comes back here through ChangeSelectedObject. The nested call does the same work, and
    ''' setting the same item again raises no further event.
    ''' </summary>
    Public Sub SelectBlendControl(ByVal bc As BlendControl)
        ComboBox1.SelectedItem = bc
        EditingProps = True
        TextBox1.Text = bc.Location.X
        TextBox2.Text = bc.Location.Y
        TextBox4.Text = bc.Size.Width
        TextBox3.Text = bc.Size.Height
        EditingProps = False
        ' Reading locked needs the EnumeratedBlendControl cast. A BlendControl of any other class
        ' makes that cast throw, and the exception leaves this method after the fields are filled
        ' but before selectedobject is set.
        If ObjectToEnumeratedBlendControl(bc).locked Then
            TextBox1.Enabled = False
            TextBox2.Enabled = False
            TextBox3.Enabled = False
            TextBox4.Enabled = False
        Else
            TextBox1.Enabled = True
            TextBox2.Enabled = True
            TextBox3.Enabled = True
            TextBox4.Enabled = True
        End If
        LoseFocus()
        ' LoseFocus has an empty body, so the only focus change made here is marking this element
        ' as focused.
        bc.Focused = True
        selectedobject = bc
    End Sub
    Public Function ObjectToLabel(ByVal obj As Object) As ELabel
        Return obj
    End Function
    ''' <summary>
    ''' Does the same steps as SelectBlendControl. The locked flag is read through an ELabel cast
    ''' instead.
    ''' </summary>
    Public Sub SelectLabel(ByVal lab As BlendLabel)
        ComboBox1.SelectedItem = lab
        EditingProps = True
        TextBox1.Text = lab.Location.X
        TextBox2.Text = lab.Location.Y
        TextBox4.Text = lab.Size.Width
        TextBox3.Text = lab.Size.Height
        EditingProps = False
        If ObjectToLabel(lab).locked Then
            TextBox1.Enabled = False
            TextBox2.Enabled = False
            TextBox3.Enabled = False
            TextBox4.Enabled = False
        Else
            TextBox1.Enabled = True
            TextBox2.Enabled = True
            TextBox3.Enabled = True
            TextBox4.Enabled = True
        End If
        LoseFocus()
        lab.Focused = True
        selectedobject = lab
    End Sub
    ''' <summary>
    ''' Does the same steps as SelectBlendControl for a control host. Here EditingProps is raised
    ''' before the ComboBox1 selection, and the element is marked focused before LoseFocus runs.
    ''' </summary>
    Public Sub SelectRECT(ByVal w As WindowsControlHost)
        EditingProps = True
        ComboBox1.SelectedItem = w
        TextBox1.Text = w.Location.X
        TextBox2.Text = w.Location.Y
        TextBox4.Text = w.Size.Width
        TextBox3.Text = w.Size.Height
        EditingProps = False
        If ObjectToEnumeratedWindowsControlHost(w).locked Then
            TextBox1.Enabled = False
            TextBox2.Enabled = False
            TextBox3.Enabled = False
            TextBox4.Enabled = False
        Else
            TextBox1.Enabled = True
            TextBox2.Enabled = True
            TextBox3.Enabled = True
            TextBox4.Enabled = True
        End If
        w.Focused = True
        LoseFocus()
        selectedobject = w
    End Sub
    ''' <summary>
    ''' Starts a new design. All editing controls are disabled and the element list is cleared
    ''' first. On the first run frm is Nothing, so Close throws, and that exception is swallowed.
    ''' Cancelling the file dialog returns with everything still disabled. The controls are enabled
    ''' again only once the new surface is shown.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Button2.Enabled = False
        Button3.Enabled = False
        Button4.Enabled = False
        ComboBox1.Enabled = False
        TextBox1.Enabled = False
        TextBox2.Enabled = False
        TextBox3.Enabled = False
        TextBox4.Enabled = False
        ComboBox1.Items.Clear()
        Dim dr As DialogResult
        Try
            frm.Close()
        Catch ex As Exception

        End Try
        dr = OpenFileDialog1.ShowDialog
        If dr = Windows.Forms.DialogResult.Cancel Then Return
        Try
            Dim bm As Bitmap = Image.FromFile(OpenFileDialog1.FileName)
            frm = New BlendForm(bm)
            frm.ShowInTaskbar = False
            frm.Show()
            frm.Paint(frm.LastBitmap)
            ' Places the surface 220 pixels to the right of the designer at the same top edge. A
            ' designer at (100, 50) puts it at (320, 50).
            frm.Location = New Point(Me.Location.X + 220, Me.Location.Y)
            ' Converts the surface's window handle into a WinForms Form. Making that form owned
            ' keeps it above the designer and minimizes it along with the designer.
            Me.AddOwnedForm(Control.FromHandle(frm.HWnd))
            Button2.Enabled = True
            Button3.Enabled = True
            Button4.Enabled = True
            ComboBox1.Enabled = True
            TextBox1.Enabled = True
            TextBox2.Enabled = True
            TextBox3.Enabled = True
            TextBox4.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds an image element. The file is loaded with Image.FromFile, and any failure in loading or
    ''' building is shown in a message box instead of being raised.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim dr As DialogResult
        dr = OpenFileDialog1.ShowDialog
        If dr = Windows.Forms.DialogResult.Cancel Then Return
        Try
            Dim bm As Bitmap = Image.FromFile(OpenFileDialog1.FileName)
            Dim name As String
            With OpenFileDialog1.FileName
                ' Keeps the text after the last backslash, so "pics\logo.png" gives "logo.png".
                ' With no backslash, LastIndexOf returns -1, so Substring(0) keeps the whole name.
                name = .Substring(.LastIndexOf("\") + 1)
            End With
            Dim cp As New EnumeratedBlendControl(name)
            cp.Parent = frm
            cp.TransparencyBuffer = 0.22
            cp.Show()
            cp.Paint(bm, True)
            cp.Location = New Point(10, 10)
            ' The element is selected through the SubType dispatch, so it is handled as whatever
            ' pair its Type and SubType match.
            ChangeSelectedObject(cp)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Licensing.LoadLicense("YOUR_LICENSE_KEY", "YOUR_LICENSE_PASSWORD")
        frm = New BlendForm(New Bitmap(1, 1))
        frm = Nothing
        ' Index 0 of ComboBox2 makes the arrow buttons move the element. Any other index makes
        ' them resize it.
        ComboBox2.SelectedIndex = 0
        MsgBox("Welcome to the PelroRo Designer. Please see the PelroRo Documentation (included with your distribution of PelroRo) to learn how to use this tool.", Functions.MessageBoxStyle.Ok, "Welcome")
    End Sub

    ''' <summary>
    ''' Adds a control host at (10, 10) on the surface and selects it directly through SelectRECT.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try
            Dim w As New EnumeratedControlHost
            w.Parent = frm
            w.Show()
            w.Paint()
            w.Location = New Point(10, 10)
            w.Opacity = 0.99
            SelectRECT(w)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Mono clears the selection, raising this event, before it removes the selected item, so
        ' Delete Object would stop there with nothing to select.
        If ComboBox1.SelectedItem Is Nothing Then Return
        ChangeSelectedObject(ComboBox1.SelectedItem)
    End Sub

    ''' <summary>
    ''' Runs for each keystroke as well as for arrow-button steps. The text is converted by VB's
    ''' implicit conversion, so "12a" or an empty box throws. That exception is logged to the
    ''' console and the element is unchanged. Labels carry Type BlendControl, so they take the
    ''' BlendControl branch.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If EditingProps Then Return
        Try
            Dim obj As BlendObject = selectedobject
            If obj.Type = ObjectType.BlendControl Then obj.BlendControl.Location = New Point(TextBox1.Text, obj.BlendControl.Location.Y)
            If obj.Type = ObjectType.WindowsControlHost Then obj.WindowsControlHost.Location = New Point(TextBox1.Text, obj.WindowsControlHost.Location.Y)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        If EditingProps Then Return
        Try
            Dim obj As BlendObject = selectedobject
            If obj.Type = ObjectType.BlendControl Then obj.BlendControl.Location = New Point(obj.BlendControl.Location.X, TextBox2.Text)
            If obj.Type = ObjectType.WindowsControlHost Then obj.WindowsControlHost.Location = New Point(obj.WindowsControlHost.Location.X, TextBox2.Text)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the other field handlers, except that a failed conversion here is dropped without
    ''' being logged.
    ''' </summary>
    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If EditingProps Then Return
        Try
            Dim obj As BlendObject = selectedobject
            If obj.Type = ObjectType.BlendControl Then obj.BlendControl.Size = New Size(TextBox4.Text, obj.BlendControl.Size.Height)
            If obj.Type = ObjectType.WindowsControlHost Then obj.WindowsControlHost.Size = New Size(TextBox4.Text, obj.WindowsControlHost.Size.Height)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        If EditingProps Then Return
        Try
            Dim obj As BlendObject = selectedobject
            If obj.Type = ObjectType.BlendControl Then obj.BlendControl.Size = New Size(obj.BlendControl.Size.Width, TextBox3.Text)
            If obj.Type = ObjectType.WindowsControlHost Then obj.WindowsControlHost.Size = New Size(obj.WindowsControlHost.Size.Width, TextBox3.Text)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles locked and enables or disables the four fields to match. The EnumeratedBlendControl
    ''' cast is tried first, and its failure moves to the label path in the Catch. A control host is
    ''' toggled through its own cast. Any other exception, including one from a Nothing selection,
    ''' is swallowed.
    ''' </summary>
    Private Sub LockUnlockToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim obj As BlendObject = selectedobject
            If obj.Type = ObjectType.BlendControl Then
                Try
                    If Not ObjectToEnumeratedBlendControl(obj).locked Then
                        TextBox1.Enabled = False
                        TextBox2.Enabled = False
                        TextBox3.Enabled = False
                        TextBox4.Enabled = False
                        ObjectToEnumeratedBlendControl(obj).locked = True
                    Else
                        TextBox1.Enabled = True
                        TextBox2.Enabled = True
                        TextBox3.Enabled = True
                        TextBox4.Enabled = True
                        ObjectToEnumeratedBlendControl(obj).locked = False
                    End If
                Catch ex As Exception
                    If Not ObjectToLabel(obj).locked Then
                        TextBox1.Enabled = False
                        TextBox2.Enabled = False
                        TextBox3.Enabled = False
                        TextBox4.Enabled = False
                        ObjectToLabel(obj).locked = True
                    Else
                        TextBox1.Enabled = True
                        TextBox2.Enabled = True
                        TextBox3.Enabled = True
                        TextBox4.Enabled = True
                        ObjectToLabel(obj).locked = False
                    End If
                End Try
                ' The fields follow the state just set. For a label this cast throws, after the
                ' Catch above has set its state and fields.
                If ObjectToEnumeratedBlendControl(obj).locked Then
                    TextBox1.Enabled = False
                    TextBox2.Enabled = False
                    TextBox3.Enabled = False
                    TextBox4.Enabled = False
                    ObjectToEnumeratedBlendControl(obj).locked = True
                Else
                    TextBox1.Enabled = True
                    TextBox2.Enabled = True
                    TextBox3.Enabled = True
                    TextBox4.Enabled = True
                    ObjectToEnumeratedBlendControl(obj).locked = False
                End If
            End If
            If obj.Type = ObjectType.WindowsControlHost Then
                If Not ObjectToEnumeratedWindowsControlHost(obj).locked Then
                    TextBox1.Enabled = False
                    TextBox2.Enabled = False
                    TextBox3.Enabled = False
                    TextBox4.Enabled = False
                    ObjectToEnumeratedWindowsControlHost(obj).locked = True
                Else
                    TextBox1.Enabled = True
                    TextBox2.Enabled = True
                    TextBox3.Enabled = True
                    TextBox4.Enabled = True
                    ObjectToEnumeratedWindowsControlHost(obj).locked = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BringForwardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BringForwardToolStripMenuItem.Click
        ' Does nothing until an element is selected. Any Type other than BlendControl is treated
        ' as a WindowsControlHost.
        Dim obj As BlendObject = selectedobject
        If obj Is Nothing Then Return
        If obj.Type = ObjectType.BlendControl Then
            obj.BlendControl.BringForward()
        Else
            obj.WindowsControlHost.BringForward()
        End If
    End Sub
    ''' <summary>
    ''' Does the same as BringForward, moving the element one step down the stacking order instead.
    ''' </summary>
    Private Sub SendBackwardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendBackwardToolStripMenuItem.Click
        Dim obj As BlendObject = selectedobject
        If obj Is Nothing Then Return
        If obj.Type = ObjectType.BlendControl Then
            obj.BlendControl.SendBackward()
        Else
            obj.WindowsControlHost.SendBackward()
        End If
    End Sub
    Private Sub BringToFrontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BringToFrontToolStripMenuItem.Click
        Dim obj As BlendObject = selectedobject
        If obj Is Nothing Then Return
        If obj.Type = ObjectType.BlendControl Then
            obj.BlendControl.BringToFront()
        Else
            obj.WindowsControlHost.BringToFront()
        End If
    End Sub
    Private Sub SendToBackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendToBackToolStripMenuItem.Click
        Dim obj As BlendObject = selectedobject
        If obj Is Nothing Then Return
        If obj.Type = ObjectType.BlendControl Then
            obj.BlendControl.SendToBack()
        Else
            obj.WindowsControlHost.SendToBack()
        End If
    End Sub
    ''' <summary>
    ''' The InputBox string is converted to the numeric opacity by VB, using the current culture, so
    ''' "0.5" gives 0.5. Cancel returns an empty string, which fails the conversion and is reported
    ''' in a message box.
    ''' </summary>
    Private Sub SetOpacityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetOpacityToolStripMenuItem.Click
        Dim obj As BlendObject = selectedobject
        If obj Is Nothing Then Return
        If obj.Type = ObjectType.BlendControl Then
            Try
                Dim s As String = InputBox("Please enter a decimal value between 0 and 1 to indicate the opacity of this object. The current opacity level is " & obj.BlendControl.Opacity.ToString)
                obj.BlendControl.Opacity = s
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        ElseIf obj.Type = ObjectType.WindowsControlHost Then
            Try
                Dim s As String = InputBox("Please enter a decimal value between 0 and 1 to indicate the opacity of this object. The current opacity level is " & obj.WindowsControlHost.Opacity.ToString)
                obj.WindowsControlHost.Opacity = s
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Elements with Type BlendControl, labels included, get a message instead of a colour dialog.
    ''' </summary>
    Private Sub SetBackColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetBackColorToolStripMenuItem.Click
        Dim obj As BlendObject = selectedobject
        If obj Is Nothing Then Return
        If obj.Type = ObjectType.BlendControl Then
            MsgBox("This property is only valid for RECT's")
        Else
            ' The dialog starts at the current colour and its result is not checked. On Cancel the
            ' line below therefore writes back the same colour, leaving the element as it was.
            ColorDialog1.Color = obj.WindowsControlHost.BackColor
            Dim dr As DialogResult = ColorDialog1.ShowDialog
            obj.WindowsControlHost.BackColor = ColorDialog1.Color
        End If
    End Sub
    ''' <summary>
    ''' Adds a label with the text entered in the InputBox. UseSquareRegion is set only after the
    ''' label has been selected.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            Dim pr As New ELabel(InputBox("Please enter string"))
            pr.Parent = frm
            pr.Show()
            pr.Location = New Point(10, 10)
            SelectLabel(pr)
            pr.UseSquareRegion = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The ELabel cast throws for any non-label selection or for Nothing, and the error is shown in
    ''' a message box.
    ''' </summary>
    Private Sub SetTextToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetTextToolStripMenuItem.Click
        Try
            ObjectToLabel(selectedobject).Text = InputBox("Please enter string")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Cancel returns before the selection is touched. A non-label selection fails at the cast and
    ''' is reported.
    ''' </summary>
    Private Sub SetFontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetFontToolStripMenuItem.Click
        Try
            Dim fd As New FontDialog
            If fd.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return
            ObjectToLabel(selectedobject).Font = fd.Font
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The colour dialog is shown before the selection is checked, so a non-label selection fails
    ''' only after a colour is picked.
    ''' </summary>
    Private Sub SetTextColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetTextColorToolStripMenuItem.Click
        Try
            If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return
            ObjectToLabel(selectedobject).TextColor = ColorDialog1.Color
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Each arrow flag is set to False by its button's MouseDown handler and set True only by the
    ''' matching MouseUp handler. That handler can run only when DoEvents pumps messages inside the
    ''' loop.
    ''' </summary>
    Dim uparrowmouseup As Boolean = False
    ''' <summary>
    ''' Repeats while the button is held down. The first step is followed by an extra 200 ms pause,
    ''' and later steps come every 2 ms plus message pumping. Each step edits a field's text, which
    ''' fires its TextChanged handler and moves or resizes the element. In mode 0 this decreases Y;
    ''' otherwise it increases height.
    ''' </summary>
    Private Sub UpArrow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button6.MouseDown
        uparrowmouseup = False
        Dim first As Boolean = True
        While Not uparrowmouseup
            My.Application.DoEvents()
            Try
                If ComboBox2.SelectedIndex = 0 Then
                    ' The text is converted to a number, changed by one and converted back, so
                    ' "10" becomes "9". Text that won't convert throws, the throw is swallowed,
                    ' and the loop goes on without changing anything.
                    TextBox2.Text -= 1
                Else
                    TextBox3.Text += 1
                End If
            Catch ex As Exception
            End Try
            Threading.Thread.Sleep(2)
            If first Then
                first = False
                Threading.Thread.Sleep(200)
            End If
            My.Application.DoEvents()
        End While
    End Sub
    Dim rightarrowup As Boolean = True
    ''' <summary>
    ''' In mode 0 this increases X; otherwise it increases width. Messages are pumped only at the
    ''' end of each pass, so the first step is applied before any MouseUp can be seen.
    ''' </summary>
    Private Sub Rightarrow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button7.MouseDown
        rightarrowup = False
        Dim first As Boolean = True
        While Not rightarrowup
            Try
                If ComboBox2.SelectedIndex = 0 Then
                    TextBox1.Text += 1
                Else
                    TextBox4.Text += 1
                End If
            Catch ex As Exception
            End Try
            Threading.Thread.Sleep(2)
            If first Then
                first = False
                Threading.Thread.Sleep(200)
            End If
            My.Application.DoEvents()
        End While
    End Sub
    Dim downarrowup As Boolean = True
    ''' <summary>
    ''' In mode 0 this increases Y; otherwise it decreases height.
    ''' </summary>
    Private Sub downarrow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button8.MouseDown
        downarrowup = False
        Dim first As Boolean = True
        While Not downarrowup
            My.Application.DoEvents()
            Try
                If ComboBox2.SelectedIndex = 0 Then
                    TextBox2.Text += 1
                Else
                    TextBox3.Text -= 1
                End If
            Catch ex As Exception

            End Try
            Threading.Thread.Sleep(2)
            If first Then
                first = False
                Threading.Thread.Sleep(200)
            End If
            My.Application.DoEvents()
        End While
    End Sub
    Dim leftarrowup As Boolean = True
    ''' <summary>
    ''' In mode 0 this decreases X; otherwise it decreases width.
    ''' </summary>
    Private Sub leftarrow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button5.MouseDown
        leftarrowup = False
        Dim first As Boolean = True
        While Not leftarrowup
            My.Application.DoEvents()
            Try
                If ComboBox2.SelectedIndex = 0 Then
                    TextBox1.Text -= 1
                Else
                    TextBox4.Text -= 1
                End If
            Catch ex As Exception

            End Try
            Threading.Thread.Sleep(2)
            If first Then
                first = False
                Threading.Thread.Sleep(200)
            End If
            My.Application.DoEvents()

        End While
    End Sub
    ''' <summary>
    ''' Deletes the selected element by hiding it and removing it from frm.Children and from
    ''' ComboBox1. Any failure, including a Nothing selection, is swallowed.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Try
            Dim obj As BlendObject = selectedobject
            If obj.Type = ObjectType.BlendControl Then obj.BlendControl.Hide()
            If obj.Type = ObjectType.WindowsControlHost Then obj.WindowsControlHost.Hide()
            frm.Children.Remove(obj)
            ComboBox1.Items.Remove(obj)
            ComboBox1.Text = Nothing
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Button6_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button6.MouseUp
        uparrowmouseup = True
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

    End Sub
    Private Sub Button5_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button5.MouseUp
        leftarrowup = True
    End Sub
    Private Sub Button8_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button8.MouseUp
        downarrowup = True
    End Sub
    Private Sub Button7_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button7.MouseUp
        rightarrowup = True
    End Sub

    ''' <summary>
    ''' Works only on a control host, because the cast throws for anything else and is swallowed.
    ''' The dialog starts at the current key and its result is not checked, so Cancel writes back
    ''' the same key.
    ''' </summary>
    Private Sub SetTransparencyKeyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cd As New ColorDialog
        Try
            Dim w As EnumeratedControlHost = selectedobject
            cd.Color = w.TransparencyKey
            Dim dr As DialogResult = cd.ShowDialog
            w.TransparencyKey = cd.Color
        Catch ex As Exception
        End Try
    End Sub
End Class
