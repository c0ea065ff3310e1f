Imports System.Drawing

Namespace Controls
    ''' <summary>
    ''' Describes one button look: the glyph frames, whether and how they animate, and the font,
    ''' colour and extra offset used for the caption.
    ''' </summary>
    Public Class ButtonState
        Public Glyphs As GlyphList
        Public Interval As Integer
        Public Type As AnimationType
        Public IsAnimation As Boolean
        Public Font As Font
        Public Color As Color
        Public TextOffset As Point
    End Class

    ''' <summary>
    ''' The values BlendButton keeps in bs, which Update and the frame handler test in turn.
    ''' </summary>
    Public Enum States As Integer
        Normal = 0
        MouseOver = 1
        MouseDown = 2
        Disabled = 3
    End Enum
End Namespace
