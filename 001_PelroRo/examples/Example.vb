''' <summary>
''' Shows a translucent window made from the 32-bit PNG named on the command line, with a label and
''' a button that closes it.
''' </summary>
Module Example
    Sub Main(ByVal args() As String)
        Dim glyph As New Bitmap(args(0))
        Dim window As New BlendForm(glyph)
        window.Draggable = True

        Dim label As New BlendLabel
        label.Parent = window
        label.Font = New Font(FontFamily.GenericSansSerif, 12)
        label.TextColor = Color.White
        label.Text = "Hello from PelroRo"

        Dim button As New BlendButton
        button.States_Normal.Glyphs(0) = New Bitmap(80, 24, Imaging.PixelFormat.Format32bppArgb)
        Graphics.FromImage(button.States_Normal.Glyphs(0)).Clear(Color.FromArgb(200, Color.SteelBlue))
        button.States_MouseOver.Glyphs(0) = button.States_Normal.Glyphs(0)
        button.States_MouseDown.Glyphs(0) = button.States_Normal.Glyphs(0)
        button.Text = "Close"
        button.Parent = window
        AddHandler button.Click, Sub()
                                     window.Close()
                                     Application.ExitThread()
                                 End Sub

        window.Location = New Point(100, 100)
        window.Show()
        label.Location = New Point(10, 10)
        button.Location = New Point(10, 40)
        Application.Run()
    End Sub
End Module
