Imports System.Drawing

Namespace Controls
''' <summary>
''' BlendButton.vb is not an overview slot, so comments start at the members.
''' </summary>
Public Class BlendButton
    Inherits BlendControl

    ''' <summary>
    ''' bs is the state currently shown and en is the enabled flag; the mouse handlers below change
    ''' bs only while en is True.
    ''' </summary>
    Private bs As States
    Private en As Boolean
    Private itext As String

    ''' <summary>
    ''' Each state comes from NewState with a single Nothing glyph at index 0, and Update sizes its
    ''' bitmap from Normal's glyph 0, so Normal's glyph must be filled before anything triggers
    ''' Update or reading its Width throws.
    ''' </summary>
    Private inormal As ButtonState
    Private imouseover As ButtonState
    Private imousedown As ButtonState
    Private idisabled As ButtonState

    ''' <summary>
    ''' The button starts enabled, with bs at its default, which is Normal (0).
    ''' </summary>
    Public Sub New()
        inormal = NewState()
        imouseover = NewState()
        imousedown = NewState()
        idisabled = NewState()
        en = True
    End Sub

    ''' <summary>
    ''' A state with an empty glyph slot 0 for the caller to fill, and black text.
    ''' </summary>
    Private Shared Function NewState() As ButtonState
        Dim s As New ButtonState
        s.Glyphs = New GlyphList
        s.Glyphs.Add(Nothing)
        s.Font = New Font(FontFamily.GenericSansSerif, 8.25)
        s.Color = Color.Black
        Return s
    End Function
    ''' <summary>
    ''' Forwards to the inherited OnMouseLeave with Me as sender and Nothing as arguments; the
    ''' MouseLeave handler here never reads its arguments.
    ''' </summary>
    Public Sub DoMouseLeave()
        OnMouseLeave(Me, Nothing)
    End Sub
    Public Sub DoMouseEnter()
        OnMouseEnter(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Every assignment raises TextChanged, whose handler calls Update, so changing the caption
    ''' redraws at once.
    ''' </summary>
    Public Property Text() As String
        Get
            Return itext
        End Get
        Set(ByVal value As String)
            itext = value
            RaiseEvent TextChanged()
        End Set
    End Property

    ''' <summary>
    ''' Returns the live object rather than a copy, so callers edit its fields in place; edits show
    ''' only at the next Update.
    ''' </summary>
    Public ReadOnly Property States_Normal() As ButtonState
        Get
            Return Me.inormal
        End Get
    End Property

    Public ReadOnly Property States_MouseOver() As ButtonState
        Get
            Return Me.imouseover
        End Get
    End Property

    Public ReadOnly Property States_MouseDown() As ButtonState
        Get
            Return Me.imousedown
        End Get
    End Property

    Public ReadOnly Property States_Disabled() As ButtonState
        Get
            Return Me.idisabled
        End Get
    End Property


    ''' <summary>
    ''' Setting this raises EnabledChanged, whose handler runs Update, so the Disabled or Normal
    ''' look appears immediately.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return en
        End Get
        Set(ByVal value As Boolean)
            en = value
            ' A disabled button shows its Disabled state; enabling it again returns it to Normal.
            If en = False Then
                bs = States.Disabled
            ElseIf bs = States.Disabled Then
                bs = States.Normal
            End If
            RaiseEvent EnabledChanged()

        End Set
    End Property
    ''' <summary>
    ''' Draws the glyph of the state held in bs, then centres the caption on it and passes the
    ''' bitmap to Paint. When that state is animated, its glyphs go to SetAnimation instead and the
    ''' bitmap gets only the caption, using the Normal state's font, colour and offset.
    ''' </summary>
    Public Sub Update()
        Dim pen As Pen
        ' The canvas always takes the Normal state's glyph size, whatever state is shown, so other
        ' states' glyphs are stretched or shrunk to fit it.
        Dim glyph As Bitmap = New Bitmap(States_Normal.Glyphs.Item(0).Width, States_Normal.Glyphs.Item(0).Height)
        Dim gr As Graphics = Graphics.FromImage(glyph)


        Dim textstate As ButtonState = Me.States_Normal
        If bs = States.Normal Then
            If States_Normal.IsAnimation = True Then
                SetAnimation(States_Normal.Glyphs, States_Normal.Interval, States_Normal.Type)

            Else
                gr.DrawImage(States_Normal.Glyphs.Item(0), New System.Drawing.Rectangle(0, 0, glyph.Width, glyph.Height))
                textstate = Me.States_Normal

            End If
        End If

        If bs = States.MouseOver Then
            If States_MouseOver.IsAnimation = True Then
                SetAnimation(States_MouseOver.Glyphs, States_MouseOver.Interval, States_MouseOver.Type)

            Else
                gr.DrawImage(States_MouseOver.Glyphs.Item(0), New System.Drawing.Rectangle(0, 0, glyph.Width, glyph.Height))
                textstate = Me.States_MouseOver

            End If
        End If

        If bs = States.MouseDown Then
            If States_MouseDown.IsAnimation = True Then
                SetAnimation(States_MouseDown.Glyphs, States_MouseDown.Interval, States_MouseDown.Type)

            Else
                gr.DrawImage(States_MouseDown.Glyphs.Item(0), New System.Drawing.Rectangle(0, 0, glyph.Width, glyph.Height))
                textstate = Me.States_MouseDown

            End If
        End If

        If bs = States.Disabled Then
            If States_Disabled.IsAnimation = True Then
                SetAnimation(States_Disabled.Glyphs, States_Disabled.Interval, States_Disabled.Type)

            Else
                gr.DrawImage(States_Disabled.Glyphs.Item(0), New System.Drawing.Rectangle(0, 0, glyph.Width, glyph.Height))
                textstate = Me.States_Disabled

            End If
        End If

        ' Measuring is bounded by the glyph size and uses the same GenericTypographic format as
        ' DrawString, so the measured box matches what is drawn.
        Dim sz As SizeF = gr.MeasureString(Text, textstate.Font, glyph.Size, StringFormat.GenericTypographic)

        Dim offset As Point = New Point(0, 0)
        ' Centres the text. A 100 by 30 glyph with text measuring 40 by 12 gives an offset of (30,
        ' 9), before the state's TextOffset is added.
        offset.X = (glyph.Width - sz.Width) / 2
        offset.Y = (glyph.Height - sz.Height) / 2
        ' The pen is only used for its Brush and is disposed right after drawing.
        pen = New Pen(textstate.Color, 1)
        gr.DrawString(Text, textstate.Font, pen.Brush, offset.X + textstate.TextOffset.X, offset.Y + textstate.TextOffset.Y, StringFormat.GenericTypographic)
        pen.Dispose()

        gr.Dispose()
        Paint(glyph, True)
    End Sub

    ''' <summary>
    ''' Runs on each animation frame. It builds a transparent canvas of the same size holding only
    ''' the caption and sets it as AnimationOverlay, so the text stays above the moving glyphs.
    ''' </summary>
    Private Sub BlendButton_AnimationFrameChanged() Handles Me.AnimationFrameChanged
        Dim pen As Pen
        Dim glyph As Bitmap = New Bitmap(States_Normal.Glyphs.Item(0).Width, States_Normal.Glyphs.Item(0).Height)
        Dim gr As Graphics = Graphics.FromImage(glyph)

        Dim textstate As ButtonState = Me.States_Normal
        ' The text takes the font, colour and offset of the state that is playing.
        If bs = States.MouseOver Then textstate = Me.States_MouseOver
        If bs = States.MouseDown Then textstate = Me.States_MouseDown
        If bs = States.Disabled Then textstate = Me.States_Disabled

        Dim sz As SizeF = gr.MeasureString(Text, textstate.Font, glyph.Size, StringFormat.GenericTypographic)

        Dim offset As Point = New Point(0, 0)
        offset.X = (glyph.Width - sz.Width) / 2
        offset.Y = (glyph.Height - sz.Height) / 2
        pen = New Pen(textstate.Color, 1)
        gr.DrawString(Text, textstate.Font, pen.Brush, offset.X + textstate.TextOffset.X, offset.Y + textstate.TextOffset.Y, StringFormat.GenericTypographic)
        pen.Dispose()

        gr.Dispose()
        AnimationOverlay = glyph
    End Sub

    Private Sub BlendButton_EnabledChanged() Handles Me.EnabledChanged
        Update()
    End Sub

    ''' <summary>
    ''' A press on a disabled button leaves bs as Disabled but still redraws.
    ''' </summary>
    Private Sub BlendButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If en = True Then
            bs = States.MouseDown
        End If
        Update()
    End Sub
    ''' <summary>
    ''' Unlike the mouse handlers, this setter ignores en, so code can force any state, even on a
    ''' disabled button.
    ''' </summary>
    Public Property ButtonState() As States
        Get
            Return bs
        End Get
        Set(ByVal value As States)

            bs = value
            Update()

        End Set
    End Property
    ''' <summary>
    ''' Entering moves to MouseOver; leaving returns to Normal.
    ''' </summary>
    Private Sub BlendButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter

        If en = True Then
            bs = States.MouseOver
        End If


        Update()
    End Sub
    Private Sub BlendButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        If en = True Then
            bs = States.Normal
        End If

        Update()
    End Sub
    ''' <summary>
    ''' Releasing goes back to MouseOver rather than Normal, because the pointer is still over the
    ''' button.
    ''' </summary>
    Private Sub BlendButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        If en = True Then
            bs = States.MouseOver
        End If

        Update()
    End Sub

    ''' <summary>
    ''' The first draw happens when the control is shown.
    ''' </summary>
    Private Sub BlendButton_OnShow() Handles Me.OnShow
        Update()
    End Sub

    Public Event TextChanged()
    Public Event EnabledChanged()

    Private Sub BlendButton_TextChanged() Handles Me.TextChanged
        Update()
    End Sub
End Class
End Namespace
