Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports PelroRo.Controls
Public Module Functions

    Friend demo As Boolean = True
    Friend demomessageshown As Boolean = False

    ''' <summary>
    ''' Builds a clickable shape from a bitmap's alpha channel. Each pixel whose alpha is strictly
    ''' above transbuff * 255 becomes a 1 x 1 rectangle in one path. For example, transbuff 0.5
    ''' gives CInt(127.5) = 128 (round to even), so only alpha 129 to 255 is kept. With 0, any pixel
    ''' with alpha 1 or more counts. With 1, no pixel passes and the region is empty.
    ''' </summary>
    Public Function GenerateRegion(ByVal bmp As Bitmap, ByVal transbuff As Double) As Region

        'Variables
        Dim bmpData As Imaging.BitmapData
        Dim GP As New GraphicsPath

        Dim NumPixels As Integer

        Dim PixelArray() As Integer

        'Defining types
        Dim thisRec As Rectangle
        Dim ptr As IntPtr

        Dim opaqueness As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim Alpha As Integer

        ' CX starts at -1 so the first increment lands on column 0. The wrap then keeps Width * CY
        ' + CX equal to i, walking rows top to bottom.
        Dim CX As Long = -1
        Dim CY As Long

        Dim i As Integer
        Dim pixel As Integer

        'Getting pixeldata and IntPtr, as 32-bit ARGB whatever the bitmap's own format, so each
        'pixel is one Integer and the rows have no padding
        bmpData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
        ptr = bmpData.Scan0
        NumPixels = bmp.Width * bmp.Height
        ' The upper bound is NumPixels, so the array has one spare slot after the copied pixels.
        ReDim PixelArray(NumPixels)

        ' The copy must happen before UnlockBits, since Scan0 only points at the pixels while the
        ' bits are locked.
        Marshal.Copy(ptr, PixelArray, 0, NumPixels)
        bmp.UnlockBits(bmpData)

        'Getting height and width
        Width = bmp.Width
        Height = bmp.Height

        'Getting opaqueness
        opaqueness = CInt(transbuff * 255)

        For i = 0 To NumPixels - 1
            CX = CX + 1
            If CX >= Width Then
                CX = 0
                CY = CY + 1
            End If
            pixel = PixelArray(Width * CY + CX)
            'Getting alpha (transparency) value
            Alpha = (pixel >> 24) And 255

            If Alpha > opaqueness Then
                thisRec = New Rectangle(CX, CY, 1, 1)
                GP.AddRectangle(thisRec)
            End If
        Next

        Return New Region(GP)
    End Function

    ''' <summary>
    ''' Reads a binary-serialized ArrayList, drops its first three entries and casts every remaining
    ''' entry to Bitmap. Fewer than three entries makes arlist(0) throw, and any later entry that is
    ''' not a Bitmap throws InvalidCastException from the cast.
    ''' </summary>
    Public Function LoadGlyphsFromDTISfile(ByVal DTISfile As String) As GlyphList

        Dim arlist As ArrayList
        Dim fs As IO.FileStream
        Dim glyphs As New GlyphList
        Dim bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter

        ' FileShare.Read lets other readers open the file while it is being read.
        fs = New IO.FileStream(DTISfile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Try
            bf = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            ' Only the types that a sequence file holds are read; any other stops with an exception.
            bf.Binder = New DTISlib.Sequence.FrameFileBinder()
            arlist = CType(bf.Deserialize(fs), ArrayList)
            ' Remove deletes the first entry equal to arlist(0), which is entry 0 itself, so these
            ' three calls strip the three leading entries.
            arlist.Remove(arlist(0))
            arlist.Remove(arlist(0))
            arlist.Remove(arlist(0))
        Finally
            ' The stream is closed even when deserialization or the binder throws.
            fs.Close()
        End Try
        Dim tmpobj As Object
        For Each tmpobj In arlist
            glyphs.Add(CType(tmpobj, Bitmap))
        Next

        Return glyphs
    End Function

    ''' <summary>
    ''' Holds everything MsgBox draws: the frame and button bitmaps, plus pixel positions measured
    ''' from the frame's top-left corner.
    ''' </summary>
    Public Class InterfaceSkin
        Public WindowGlyph As Bitmap
        Public CloseButtonNormal As Bitmap
        Public CloseButtonMouseOver As Bitmap
        Public CloseButtonMouseDown As Bitmap

        Public MinimizeButtonNormal As Bitmap
        Public MinimizeButtonMouseOver As Bitmap
        Public MinimizeButtonMouseDown As Bitmap

        Public ButtonNormal As Bitmap
        Public ButtonMouseOver As Bitmap
        Public ButtonMouseDown As Bitmap


        Public CloseButtonLocation As Point
        Public MinimizeButtonLocation As Point
        Public DefaultButtonLocation As Point
        Public ButtonSpacing As Integer

        Public TextBayTile As Bitmap
        Public TextBayOuterTile As Bitmap
        Public TextBayRightCorner As Bitmap
        Public TextBayLocation As Point
        Public TextBayHeight As Integer

        Public TitleTextLocation As Point
        Public PromptTextLocation As Point
        Public TitleTextColor As Color
        Public TitleTextFont As Font
        Public PromptTextColor As Color
        Public PromptTextFont As Font
        Public PromptTextWidth As Integer

        Public TitleTextRightMargin As Integer
        Public TextBayOuterTileRightMargin As Integer

    End Class
    Public Enum MessageBoxStyle
        Ok
        OkCancel
        YesNo
        YesNoCancel
    End Enum
    ''' <summary>
    ''' Each value equals its DialogResult, so MsgBox can convert the result with a plain CType.
    ''' </summary>
    Public Enum MsgboxResult
        Ok = DialogResult.OK
        None = DialogResult.None
        Cancel = DialogResult.Cancel
        Yes = DialogResult.Yes
        No = DialogResult.No
    End Enum
    Public Enum ilooptype
        Forwards
        Backwards
        ForwardsBackwards
        BackwardsForwards
    End Enum
    Public Enum ilooptype2
        PlayOnce
        PlayForever
    End Enum
    ''' <summary>
    ''' Created once when the module is first used; it stays in place until MessageBoxSkin is set.
    ''' </summary>
    Private imskin As InterfaceSkin = DefaultSkin()
    Private iputskin As New InterfaceSkin
    ''' <summary>
    ''' The library's own skin, made from its MessageBox resources, used until a caller sets
    ''' MessageBoxSkin. The places fit the 320 x 160 window frame.
    ''' </summary>
    Private Function DefaultSkin() As InterfaceSkin
        Dim s As New InterfaceSkin
        s.WindowGlyph = My.Resources.MessageBoxWindowFrame
        s.CloseButtonNormal = My.Resources.MessageBoxCloseButtonNormal
        s.CloseButtonMouseOver = My.Resources.MessageBoxCloseButtonMouseOver
        s.CloseButtonMouseDown = My.Resources.MessageBoxCloseButtonMouseDown
        s.MinimizeButtonNormal = My.Resources.MessageBoxMinimizeButtonNormal
        s.MinimizeButtonMouseOver = My.Resources.MessageBoxMinimizeButtonMouseOver
        s.MinimizeButtonMouseDown = My.Resources.MessageBoxMinimizeButtonMouseDown
        s.ButtonNormal = My.Resources.MessageBoxButtonNormal
        s.ButtonMouseOver = My.Resources.MessageBoxButtonMouseOver
        s.ButtonMouseDown = My.Resources.MessageBoxButtonMouseDown
        s.TextBayTile = My.Resources.MessageBoxTextBayTile
        s.TextBayOuterTile = My.Resources.MessageBoxTextBayOuterTile
        s.TextBayRightCorner = My.Resources.MessageBoxTextBayCorner
        s.CloseButtonLocation = New Point(296, 10)
        s.MinimizeButtonLocation = New Point(276, 10)
        ' The right-most button sits at this point, and MsgBox places the other buttons leftwards
        ' from it, one button width plus ButtonSpacing apart.
        s.DefaultButtonLocation = New Point(235, 127)
        s.ButtonSpacing = 6
        s.TextBayLocation = New Point(8, 8)
        s.TextBayHeight = 20
        s.TitleTextLocation = New Point(12, 10)
        s.TitleTextColor = Color.White
        s.TitleTextFont = New Font(FontFamily.GenericSansSerif, 9, FontStyle.Bold)
        s.TitleTextRightMargin = 8
        s.TextBayOuterTileRightMargin = 36
        s.PromptTextLocation = New Point(12, 40)
        s.PromptTextColor = Color.White
        s.PromptTextFont = New Font(FontFamily.GenericSansSerif, 9)
        s.PromptTextWidth = 296
        Return s
    End Function
    ''' <summary>
    ''' MsgBox reads this once at the start of each call, so a change affects the next box. A
    ''' Nothing skin makes MsgBox fail inside its Try and return None.
    ''' </summary>
    Public Property MessageBoxSkin() As InterfaceSkin
        Get
            Return imskin
        End Get
        Set(ByVal value As InterfaceSkin)
            imskin = value
        End Set
    End Property
    ''' <summary>
    ''' A single set of controls and answer state is shared by all boxes. Each MsgBox call replaces
    ''' the controls, the handlers below read buts and write result, and MsgBox returns result after
    ''' ShowDialog ends.
    ''' </summary>
    Private WithEvents but As BlendButton
    Private WithEvents secondarybut As BlendButton
    Private WithEvents frm As BlendForm
    Private WithEvents closebut As BlendButton
    Private WithEvents minimizebut As BlendButton
    Private WithEvents tertiarybut As BlendButton
    Dim buts As MessageBoxStyle = MessageBoxStyle.Ok
    Dim result As DialogResult = DialogResult.None
    Private inputstr As String = ""
    ''' <summary>
    ''' Attached to the form and every button, so Enter works wherever focus is. Only an Ok-style
    ''' box reacts, answering OK; every other style ignores keys.
    ''' </summary>
    Private Sub frm_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles frm.KeyUp, but.KeyUp, secondarybut.KeyUp, closebut.KeyUp, minimizebut.KeyUp, tertiarybut.KeyUp
        If buts = MessageBoxStyle.Ok Then
            If e.KeyCode = Keys.Enter Then
                result = DialogResult.OK
                startclose()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fades the box in by raising GlobalOpacity in 0.04 steps from its current value, about 25
    ''' steps from the 0 set before ShowDialog. Setter errors are swallowed so the loop keeps
    ''' stepping, and it stops once the form reports 1 or more.
    ''' </summary>
    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles frm.Shown
        Dim x As Double
        x = frm.GlobalOpacity
        Do Until frm.GlobalOpacity >= 1
            Try
                frm.GlobalOpacity = x
            Catch ex As Exception
            End Try
            x += 0.04
        Loop
    End Sub
    ''' <summary>
    ''' Fills a new bitmap of the requested size by repeating orig from the top-left corner, which
    ''' lets short tiles cover a bar of any width. A zero or negative size makes the Bitmap
    ''' constructor throw, which inside MsgBox ends in None.
    ''' </summary>
    Public Function SafeTile(ByVal orig As Bitmap, ByVal newsize As Size) As Bitmap
        Dim final As New Bitmap(newsize.Width, newsize.Height)
        Dim g As Graphics = Graphics.FromImage(final)
        Dim bsh As New TextureBrush(orig, Drawing2D.WrapMode.Tile)
        g.FillRectangle(bsh, 0, 0, newsize.Width, newsize.Height)
        bsh.Dispose()
        g.Dispose()
        Return final
    End Function
    ''' <summary>
    ''' The shorter overloads fill in the application's product name as the title and the library's
    ''' own icon.
    ''' </summary>
    Public Function MsgBox(ByVal Prompt As String) As MsgboxResult
        Return MsgBox(Prompt, MessageBoxStyle.Ok, Application.ProductName, My.Resources.PelroRo2)
    End Function
    Public Function MsgBox(ByVal Prompt As String, ByVal Buttons As MessageBoxStyle) As MsgboxResult
        Return MsgBox(Prompt, Buttons, Application.ProductName, My.Resources.PelroRo2)
    End Function
    Public Function MsgBox(ByVal Prompt As String, ByVal Buttons As MessageBoxStyle, ByVal Title As String) As MsgboxResult
        Return MsgBox(Prompt, Buttons, Title, My.Resources.PelroRo2)
    End Function
    ''' <summary>
    ''' Displays a flashy Message Box with a custom skin.
    ''' </summary>
    ''' <param name="Prompt">The text to display in the Message Box</param>
    ''' <param name="Buttons">The type of buttons to have on the Message Box</param>
    ''' <param name="Title">The title of the caption column on the Message Box</param>
    ''' <param name="Icon">The icon to show on the taskbar (to maintain a professional look)</param>
    ''' <returns>Returns a MsgboxResult indicating which button was pressed by the user</returns>
    Public Function MsgBox(ByVal Prompt As String, ByVal Buttons As MessageBoxStyle, ByVal Title As String, ByVal Icon As Icon) As MsgboxResult

        ' Everything from here is inside one Try, so any failure while building or showing the box
        ' returns None instead of throwing to the caller.
        Try
            ' Stored in module state so the key and click handlers know which button-to-answer
            ' mapping applies.
            buts = Buttons
            ' A box closed without a button answers None, not the last box's answer.
            result = DialogResult.None
            Dim skin As InterfaceSkin = MessageBoxSkin
            Dim sf As New StringFormat()
            sf.FormatFlags = StringFormatFlags.NoClip Or StringFormatFlags.FitBlackBox
            ' Draws on a copy, so the skin's frame bitmap stays unmarked for later boxes.
            Dim wg As New Bitmap(skin.WindowGlyph)
            Dim g As Graphics = Graphics.FromImage(wg)

            ' The title bay is as wide as the measured title plus the margin. With the 320-wide
            ' default frame, a title measuring 60 gives cropat 68: the bay runs from x 8 to 76,
            ' and the corner starts at 76. If the corner were 10 wide, the outer tile would start
            ' at 86 and be 320 - (86 + 36) = 198 wide.
            Dim cropat As Integer = g.MeasureString(Title, skin.TitleTextFont, skin.WindowGlyph.Size, sf).Width + skin.TitleTextRightMargin

            g.DrawImage(SafeTile(skin.TextBayTile, New Size(cropat, skin.TextBayHeight)), skin.TextBayLocation)
            g.DrawImage(SafeTile(skin.TextBayRightCorner, skin.TextBayRightCorner.Size), skin.TextBayLocation + New Size(cropat, 0))
            Dim otl As New Point
            otl.Y = skin.TextBayLocation.Y
            otl.X = skin.TextBayLocation.X + cropat + skin.TextBayRightCorner.Width
            ' A title too long for the frame leaves this width at zero or below, so SafeTile
            ' throws and the box returns None.
            g.DrawImage(SafeTile(skin.TextBayOuterTile, New Size(skin.WindowGlyph.Width - (otl.X + skin.TextBayOuterTileRightMargin), skin.TextBayHeight)), otl)
            g.Dispose()
            frm = New BlendForm(wg)
            but = New BlendButton
            secondarybut = New BlendButton
            tertiarybut = New BlendButton
            ' All three answer buttons share the skin's three state images, each as a single still
            ' frame.
            but.States_Normal.Glyphs(0) = skin.ButtonNormal
            but.States_Normal.IsAnimation = False
            but.States_MouseOver.Glyphs(0) = skin.ButtonMouseOver
            but.States_MouseOver.IsAnimation = False
            but.States_MouseDown.Glyphs(0) = skin.ButtonMouseDown
            but.States_MouseDown.IsAnimation = False
            secondarybut.States_Normal.Glyphs(0) = skin.ButtonNormal
            secondarybut.States_Normal.IsAnimation = False
            secondarybut.States_MouseOver.Glyphs(0) = skin.ButtonMouseOver
            secondarybut.States_MouseOver.IsAnimation = False
            secondarybut.States_MouseDown.Glyphs(0) = skin.ButtonMouseDown
            secondarybut.States_MouseDown.IsAnimation = False
            tertiarybut.States_Normal.Glyphs(0) = skin.ButtonNormal
            tertiarybut.States_Normal.IsAnimation = False
            tertiarybut.States_MouseOver.Glyphs(0) = skin.ButtonMouseOver
            tertiarybut.States_MouseOver.IsAnimation = False
            tertiarybut.States_MouseDown.Glyphs(0) = skin.ButtonMouseDown
            tertiarybut.States_MouseDown.IsAnimation = False
            tertiarybut.StartingOpacity = 0
            tertiarybut.Parent = frm
            ' Two button widths and two spacings left of the default spot. With the default spot
            ' at 235 and a 75-wide button, this gives 235 - 75 - 75 - 6 - 6 = 73. The secondary
            ' button, set further down, sits at 235 - 6 - 75 = 154, ending 6 pixels before the
            ' right-most one.
            tertiarybut.Location = New Point(skin.DefaultButtonLocation.X - skin.ButtonNormal.Width - skin.ButtonNormal.Width - skin.ButtonSpacing - skin.ButtonSpacing, skin.DefaultButtonLocation.Y)
            closebut = New BlendButton
            closebut.States_MouseDown.Glyphs(0) = skin.CloseButtonMouseDown
            closebut.States_MouseDown.IsAnimation = False
            closebut.States_MouseOver.Glyphs(0) = skin.CloseButtonMouseOver
            closebut.States_MouseOver.IsAnimation = False
            closebut.States_Normal.Glyphs(0) = skin.CloseButtonNormal
            closebut.States_Normal.IsAnimation = False
            closebut.Text = " "
            closebut.Parent = frm
            closebut.StartingOpacity = 0
            closebut.Location = skin.CloseButtonLocation
            closebut.Show()
            Dim ttxt As New BlendLabel
            Dim ptxt As New BlendLabel
            but.StartingOpacity = 0
            frm.StartingOpacity = 0
            ttxt.StartingOpacity = 0
            ptxt.StartingOpacity = 0
            secondarybut.StartingOpacity = 0
            ptxt.Font = skin.PromptTextFont
            ptxt.Text = Prompt
            ptxt.Parent = frm
            ptxt.Multiline = True
            ptxt.MultilineWidth = skin.PromptTextWidth
            secondarybut.Parent = frm
            ttxt.Parent = frm
            but.Parent = frm
            ttxt.Location = skin.TitleTextLocation
            ttxt.Font = skin.TitleTextFont
            ttxt.Text = Title
            ptxt.Location = skin.PromptTextLocation
            but.Location = skin.DefaultButtonLocation
            frm.Icon = Icon
            secondarybut.Location = New Point(skin.DefaultButtonLocation.X - skin.ButtonSpacing - skin.ButtonNormal.Width, skin.DefaultButtonLocation.Y)
            ' The right-most button carries the last answer (OK, Cancel or No), and answers run
            ' leftwards from there. The click handlers below assume exactly these labels for each
            ' style.
            If Buttons = MessageBoxStyle.Ok Then
                but.Text = "OK"
                but.Show()
            End If
            If Buttons = MessageBoxStyle.OkCancel Then
                but.Text = "Cancel"
                but.Show()
                secondarybut.Text = "OK"
                secondarybut.Show()
            End If
            If Buttons = MessageBoxStyle.YesNo Then
                but.Text = "No"
                but.Show()
                secondarybut.Text = "Yes"
                secondarybut.Show()
            End If
            If Buttons = MessageBoxStyle.YesNoCancel Then
                but.Text = "Cancel"
                but.Show()
                secondarybut.Text = "No"
                secondarybut.Show()
                tertiarybut.Text = "Yes"
                tertiarybut.Show()
            End If

            frm.Text = Title
            ttxt.Show()
            ptxt.Show()

            ttxt.TextColor = skin.TitleTextColor
            ttxt.Show()
            ptxt.TextColor = skin.PromptTextColor
            ptxt.Show()
            ' Centres the frame in the screen's working area. For example, 1920 x 1040 with a 320
            ' x 160 frame gives (800, 440).
            frm.Location = New Point((My.Computer.Screen.WorkingArea.Width - frm.LastBitmap.Width) / 2, (My.Computer.Screen.WorkingArea.Height - frm.LastBitmap.Height) / 2)
            frm.Paint(wg)
            ' Starting at 0 lets frm_Shown fade the box in from fully transparent.
            frm.GlobalOpacity = 0.0
            ' Blocks until startclose closes the form, after a handler has set result. Closing the
            ' form any other way leaves the None set at the start.
            frm.ShowDialog()
            ' Works because MsgboxResult values match DialogResult.
            Return CType(result, MsgboxResult)
        Catch ex As Exception
            Return MsgboxResult.None
        End Try
    End Function
    ''' <summary>
    ''' The middle button maps to OK, Yes or No depending on the style, matching the labels set in
    ''' MsgBox.
    ''' </summary>
    Private Sub secondarybut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles secondarybut.Click
        If buts = MessageBoxStyle.OkCancel Then result = DialogResult.OK
        If buts = MessageBoxStyle.YesNo Then result = DialogResult.Yes
        If buts = MessageBoxStyle.YesNoCancel Then result = DialogResult.No
        startclose()
    End Sub
    ''' <summary>
    ''' The right-most button answers OK, Cancel, No or Cancel for the four styles.
    ''' </summary>
    Private Sub but_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles but.Click
        If buts = MessageBoxStyle.Ok Then result = DialogResult.OK
        If buts = MessageBoxStyle.OkCancel Then result = DialogResult.Cancel
        If buts = MessageBoxStyle.YesNo Then result = DialogResult.No
        If buts = MessageBoxStyle.YesNoCancel Then result = DialogResult.Cancel
        startclose()
    End Sub
    ''' <summary>
    ''' Fades the box out in 0.06 steps, about 17 steps from full opacity, swallowing setter errors.
    ''' It then closes the form, which returns control to ShowDialog in MsgBox.
    ''' </summary>
    Private Sub startclose()
        Dim a As Double = frm.GlobalOpacity
        Do Until frm.GlobalOpacity <= 0
            Try
                frm.GlobalOpacity = a
            Catch ex As Exception
            End Try
            a = a - 0.06
        Loop
        frm.Close()
    End Sub
    ''' <summary>
    ''' Only a YesNoCancel box shows this button, and there it means Yes.
    ''' </summary>
    Private Sub tertiarybut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tertiarybut.Click
        If buts = MessageBoxStyle.YesNoCancel Then result = DialogResult.Yes
        startclose()
    End Sub
    ''' <summary>
    ''' The close button answers OK for an Ok box and Cancel for OkCancel or YesNoCancel. A YesNo
    ''' box has no mapping, so the click leaves it open.
    ''' </summary>
    Private Sub closebut_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles closebut.MouseClick
        If buts = MessageBoxStyle.Ok Then
            result = DialogResult.OK
            startclose()
        End If
        If buts = MessageBoxStyle.OkCancel Then
            result = DialogResult.Cancel
            startclose()
        End If
        If buts = MessageBoxStyle.YesNoCancel Then
            result = DialogResult.Cancel
            startclose()
        End If
    End Sub
End Module
