''' <summary>
''' A list of bitmaps with nothing added beyond List(Of Bitmap).
''' </summary>
Public Class GlyphList
    Inherits List(Of Bitmap)

End Class
