Imports System.Drawing
Namespace Controls
Partial Public Class BlendLabel

    Public Sub New()
        ifont = New Font(FontFamily.GenericSansSerif, 8.25)
        ibrush = New SolidBrush(Color.Black)
        iformat = New StringFormat
    End Sub

    ''' <summary>
    ''' Draws Text into a new glyph just large enough for it and paints it. Multiline wraps the
    ''' text at MultilineWidth; UseMaxWidth keeps it to one line no wider than MaxWidth, trimmed
    ''' as Trimming says. OffSet moves the text inside the glyph. The click region follows the
    ''' drawn text, or covers the whole glyph with UseSquareRegion.
    ''' </summary>
    Private Sub updatetext()
        Dim txt As String = If(itext, "")
        Dim fmt As New StringFormat(iformat)
        Dim sz As SizeF
        Using measure As New Bitmap(1, 1), mg As Graphics = Graphics.FromImage(measure)
            mg.TextRenderingHint = irenhint
            If imulti Then
                sz = mg.MeasureString(txt, ifont, imultiwidth, fmt)
            Else
                fmt.FormatFlags = fmt.FormatFlags Or StringFormatFlags.NoWrap
                sz = mg.MeasureString(txt, ifont, New PointF(0, 0), fmt)
                If usemwidth And sz.Width > mwidth Then sz.Width = mwidth
            End If
        End Using
        Dim glyph As New Bitmap(Math.Max(1, CInt(Math.Ceiling(sz.Width)) + ioffset.X), Math.Max(1, CInt(Math.Ceiling(sz.Height)) + ioffset.Y), Imaging.PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(glyph)
            g.SmoothingMode = iSmoothingMode
            g.TextRenderingHint = irenhint
            g.DrawString(txt, ifont, ibrush, New RectangleF(ioffset.X, ioffset.Y, sz.Width, sz.Height), fmt)
        End Using
        Paint(glyph, True)
        If squareregion Then SetRegion(New Region(New Rectangle(0, 0, glyph.Width, glyph.Height)))
    End Sub

End Class
End Namespace
