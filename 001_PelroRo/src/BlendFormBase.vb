' Shows a 32-bit alpha bitmap on a borderless layered top-level form, without the click-through
' hit-test control used by BlendControlBase. SetBitmap builds a memory DC holding the bitmap,
' pushes it with UpdateLayeredWindow, and frees the GDI handles whether or not the call succeeds.
Imports System.Drawing.Imaging

Class BlendFormBase
    Inherits Form

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Makes the protected UpdateZOrder callable from outside the form.
    ''' </summary>
    Public Sub UpdateOrder()
        Me.UpdateZOrder()
    End Sub

    Public Sub New()
        Me.StartPosition = FormStartPosition.WindowsDefaultLocation
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
    End Sub

    Public Sub SetBitmap(ByVal bitmap As Bitmap)
        SetBitmap(bitmap, 255)
    End Sub
    ''' <summary>
    ''' A pixel format other than 32bppArgb only logs a warning here and the update still goes
    ''' ahead. Opacity 255 keeps each pixel's own alpha.
    ''' </summary>
    Public Sub SetBitmap(ByVal bitmap As Bitmap, ByVal opacity As Byte)
        If bitmap.PixelFormat <> Imaging.PixelFormat.Format32bppArgb Then
            Console.WriteLine("PELRORO CORE:: WARNING - NON 32 BIT ALPHA TRANSLUCENT PNG IMAGE DETECTED, ATTEMPTING TO PROCEED NORMALLY. IF AN ERROR IS THROWN SOON AFTER THIS, THERE IS A PROBLEM WITH THE BITMAP YOU ARE TRYING TO LOAD AS THE MAIN GLPYH FOR A BLENDFORM")
        End If

        Dim screenDC As IntPtr = Win32.GetDC(IntPtr.Zero)
        Dim memDc As IntPtr = Win32.CreateCompatibleDC(screenDC)
        Dim hBitmap As IntPtr = IntPtr.Zero
        Dim hOldBitmap As IntPtr = IntPtr.Zero

        Try
            hBitmap = bitmap.GetHbitmap(Color.FromArgb(0))
            hOldBitmap = Win32.SelectObject(memDc, hBitmap)

            Dim blend As Win32.BLENDFUNCTION
            Dim size As Win32.Size = New Win32.Size(bitmap.Width, bitmap.Height)
            Dim pointSource As Win32.Point = New Win32.Point(0, 0)
            Dim topPos As Win32.Point = New Win32.Point(Me.Left, Me.Top)

            blend = New Win32.BLENDFUNCTION
            blend.BlendOp = Win32.AC_SRC_OVER
            blend.BlendFlags = 0
            blend.SourceConstantAlpha = opacity
            blend.AlphaFormat = Win32.AC_SRC_ALPHA

            ' Exceptions are not caught here; they reach the caller after the Finally block has
            ' released the DCs and the bitmap.
            Win32.UpdateLayeredWindow(Me.Handle, screenDC, topPos, size, memDc, pointSource, 0, blend, Win32.ULW_ALPHA)
        Finally
            Win32.ReleaseDC(IntPtr.Zero, screenDC)
            If hBitmap <> IntPtr.Zero Then
                Win32.SelectObject(memDc, hOldBitmap)
                Win32.DeleteObject(hBitmap)
            End If
            Win32.DeleteDC(memDc)
        End Try

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        'standared practice as how to make a borderless form, microsoft win32 stuff
        Get
            Dim cp As Windows.Forms.CreateParams = MyBase.CreateParams
            ' Only one extended bit is added here, unlike BlendControlBase, which adds a second.
            cp.ExStyle = cp.ExStyle Or 524288
            Return cp
        End Get
    End Property

End Class
