Imports System.Drawing
Namespace Controls
Partial Public Class BlendLabel

    Inherits BlendControl
    ''' <summary>
    ''' A fixed name that identifies this control kind.
    ''' </summary>
    Public Overrides ReadOnly Property SubType() As String
        Get
            Return "BlendLabel"
        End Get
    End Property
    ''' <summary>
    ''' Most setters reach updatetext, either directly or by raising an event whose handler here
    ''' calls it, so each change re-renders the label.
    ''' </summary>
    Public Event MultilineWidthChanged()

    Private Sub OnMultilineWidthChanged() Handles Me.MultilineWidthChanged

        updatetext()
    End Sub
    ''' <summary>
    ''' TextColor reads and writes ibrush directly, so ibrush must exist before TextColor is used.
    ''' </summary>
    Private itext As String
    Private ifont As Font
    Private ibrush As SolidBrush
    Private isize As Size
    Private iformat As StringFormat
    Private isshadow As Boolean
    Private irenhint As System.Drawing.Text.TextRenderingHint
    Private imulti As Boolean
    Private iSmoothingMode As Drawing2D.SmoothingMode
    Private imultiwidth As Integer
    Public Property MultilineWidth() As Integer
        Get
            Return imultiwidth
        End Get
        Set(ByVal value As Integer)
            imultiwidth = value
            RaiseEvent MultilineWidthChanged()
        End Set
    End Property
    Private Sub OnMultilineChanged() Handles Me.MultilineChanged

        updatetext()
    End Sub
    Public Event MultilineChanged()
    Public Event SmoothingModeChanged()
    Public Event TextRenderingHintChanged()

    Private Sub OnTextRenderingHintChanged() Handles Me.TextRenderingHintChanged

        updatetext()
    End Sub
    Private Sub OnSmoothingModeChanged() Handles Me.SmoothingModeChanged

        updatetext()
    End Sub
    ''' <summary>
    ''' Writes into iformat, the same StringFormat object that Format returned or was given, so
    ''' whoever holds that object sees the change too.
    ''' </summary>
    Public Property Trimming() As System.Drawing.StringTrimming
        Get
            Return iformat.Trimming
        End Get
        Set(ByVal value As System.Drawing.StringTrimming)

            iformat.Trimming = value

            updatetext()
        End Set
    End Property
    Private mwidth As Integer
    Private usemwidth As Boolean
    ''' <summary>
    ''' Calls updatetext directly and raises no event.
    ''' </summary>
    Public Property MaxWidth() As Integer
        Get
            Return Me.mwidth
        End Get
        Set(ByVal value As Integer)
            mwidth = value

            updatetext()
        End Set
    End Property
    ''' <summary>
    ''' Turning this on clears imulti without raising MultilineChanged. Turning it off does not turn
    ''' Multiline back on.
    ''' </summary>
    Public Property UseMaxWidth() As Boolean
        Get
            Return Me.usemwidth
        End Get
        Set(ByVal value As Boolean)

            usemwidth = value

            If value = True Then
                imulti = False

            End If


            updatetext()
        End Set
    End Property
    Private ioffset As Point
    ''' <summary>
    ''' Stored as a copy of the Point, so changing fields on the returned value does not redraw;
    ''' assign a whole new Point instead.
    ''' </summary>
    Public Property OffSet() As Point
        Get
            Return ioffset
        End Get
        Set(ByVal value As Point)
            ioffset = value

            updatetext()
        End Set
    End Property

    Private squareregion As Boolean
    Public Property UseSquareRegion() As Boolean
        Get
            Return Me.squareregion
        End Get
        Set(ByVal Value As Boolean)
            squareregion = Value
            updatetext()
        End Set
    End Property
    ''' <summary>
    ''' A plain public field, so setting it triggers no redraw.
    ''' </summary>
    Public OffsetSpacing As Integer

    ''' <summary>
    ''' Whether the text will be displayed as multiple lines
    ''' </summary>
    Public Property Multiline() As Boolean
        Get
            Return imulti
        End Get
        Set(ByVal Value As Boolean)
            ' Raising MultilineChanged leads to updatetext through OnMultilineChanged.
            imulti = Value
            RaiseEvent MultilineChanged()

        End Set
    End Property
    ''' <summary>
    ''' IGNORE
    ''' </summary>
    Public Property SmoothingMode() As Drawing2D.SmoothingMode
        Get
            Return iSmoothingMode
        End Get
        Set(ByVal Value As Drawing2D.SmoothingMode)
            iSmoothingMode = Value
            RaiseEvent SmoothingModeChanged()

        End Set
    End Property
    Public Property TextRenderingHint() As System.Drawing.Text.TextRenderingHint
        Get
            Return irenhint
        End Get
        Set(ByVal value As System.Drawing.Text.TextRenderingHint)
            irenhint = value
            RaiseEvent TextRenderingHintChanged()

        End Set
    End Property


    Public Property Format() As StringFormat
        Get
            Return iformat
        End Get
        Set(ByVal Value As StringFormat)
            ' Replacing the format swaps the object, so later Trimming changes act on the new one.
            iformat = Value
            RaiseEvent FormatChanged()

        End Set
    End Property
    Public Event FormatChanged()
    Private Sub OnFormatChanged() Handles Me.FormatChanged

        updatetext()
    End Sub
    Public Property Font() As Font
        Get
            Return ifont
        End Get
        Set(ByVal Value As Font)
            ifont = Value
            RaiseEvent FontChanged()

        End Set
    End Property
    ''' <summary>
    ''' Stored here, but the getter reports the brush's colour instead.
    ''' </summary>
    Private icolor As System.Drawing.Color


    Public Property TextColor() As System.Drawing.Color
        Get

            Return ibrush.Color
        End Get
        Set(ByVal value As System.Drawing.Color)

            icolor = value
            ibrush.Color = value
            RaiseEvent TextColorChanged()
        End Set
    End Property
    Public Property Text() As String
        Get
            Return itext
        End Get
        Set(ByVal Value As String)

            itext = Value
            RaiseEvent TextChanged()

        End Set
    End Property
    Public Event TextChanged()
    Public Event FontChanged()

    Public Event TextColorChanged()

    ''' <summary>
    ''' The first render happens when the control is shown.
    ''' </summary>
    Private Sub BlendLabel_OnShow() Handles Me.OnShow
        updatetext()
    End Sub
    Private Sub OnTextColorChanged() Handles Me.TextColorChanged

        updatetext()
    End Sub
    Private Sub OnFontChanged() Handles Me.FontChanged
        updatetext()
    End Sub

    Private Sub OnTextChanged() Handles Me.TextChanged
        updatetext()
    End Sub


End Class
End Namespace
