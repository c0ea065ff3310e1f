' Shows a 32-bit ARGB bitmap with per-pixel alpha on a borderless layered form, and handles mouse
' input through a separate UserControl, HitTest. The form is made click-through in the
' constructor, so input reaches HitTest instead. HitTest's region is built from the bitmap pixels
' whose alpha is above a threshold. SafeShow must run once after Owner is set, so that HitTest is
' placed inside the owner form, and UpdateLocation keeps HitTest lined up under the form as either
' one moves.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Class BlendControlBase
    Inherits Form

    Private Const GWL_EXSTYLE As Int32 = (-20)
    ' Get a reference to the API function that can alter the
    ' behavior of the window by adding/removing styles.
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal HWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer

    ' Get a reference to the API function that lets us get
    ' to the current style of the form
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal HWnd As IntPtr, ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' Receives the mouse input for the form. Its region comes from SetRegion, its parent and size
    ''' from SafeShow, and its position from UpdateLocation; it is declared WithEvents so its events
    ''' can be handled.
    ''' </summary>
    Public WithEvents HitTest As New UserControl

    ''' <summary>
    ''' Alpha threshold given as a fraction of 255. SetRegion counts a pixel as part of HitTest only
    ''' when its alpha is above this fraction.
    ''' </summary>
    Public transbuff As Double = 0.5
    ''' <summary>
    ''' Makes the setup in SafeShow run only once.
    ''' </summary>
    Private firstshow As Boolean = True
    Private api As New Win32

    ''' <summary>
    ''' Reads the current extended style and then sets or clears only the WS_EX_TRANSPARENT bit, so
    ''' every other extended style bit is kept.
    ''' </summary>
    Public Sub SetTransparent(ByVal IsInvisibleToMouseEvents As Boolean)
        If IsInvisibleToMouseEvents Then
            ' Add the flags to make the window invisible
            ' for mouse and key events
            SetWindowLong(Me.Handle, GWL_EXSTYLE, GetWindowLong(Me.Handle, GWL_EXSTYLE) Or Win32.WindowStyles.WS_EX_TRANSPARENT)
        Else
            ' Return the form to the default state.
            SetWindowLong(Me.Handle, GWL_EXSTYLE, GetWindowLong(Me.Handle, GWL_EXSTYLE) And Not Win32.WindowStyles.WS_EX_TRANSPARENT)
        End If
    End Sub

    Public Sub New()
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.MaximizeBox = False
        ' Reading Me.Handle here creates the window, and CreateParams has already added its
        ' extended bits at that point; OR-ing in WS_EX_TRANSPARENT makes the form click-through
        ' from the start.
        SetWindowLong(Me.Handle, GWL_EXSTYLE, GetWindowLong(Me.Handle, GWL_EXSTYLE) Or Win32.WindowStyles.WS_EX_TRANSPARENT)
        Me.Location = HitTest.Location

    End Sub

    Public Sub SetBitmap(ByVal bitmap As Bitmap, ByVal regionchanged As Boolean)
        SetBitmap(bitmap, 255, regionchanged)
    End Sub
    ''' <summary>
    ''' SourceConstantAlpha scales the whole image on top of each pixel's own alpha, so 255 leaves
    ''' the bitmap's alpha unchanged. A non-32bppArgb bitmap is rejected before any GDI handle is
    ''' made.
    ''' </summary>
    Public Sub SetBitmap(ByVal bitmap As Bitmap, ByVal opacity As Byte, ByVal regionchanged As Boolean)
        If bitmap.PixelFormat <> Imaging.PixelFormat.Format32bppArgb Then
            Throw New ApplicationException("The bitmap must be 32ppp with alpha-channel.")
        End If

        Dim screenDC As IntPtr = Win32.GetDC(IntPtr.Zero)
        Dim memDc As IntPtr = Win32.CreateCompatibleDC(screenDC)
        Dim hBitmap As IntPtr = IntPtr.Zero
        Dim hOldBitmap As IntPtr = IntPtr.Zero

        Try
            ' Color.FromArgb(0) is the background used for the HBITMAP, so fully transparent
            ' pixels stay at zero.
            hBitmap = bitmap.GetHbitmap(Color.FromArgb(0))
            ' The DC's previous bitmap is kept so it can be selected back before hBitmap is
            ' deleted.
            hOldBitmap = Win32.SelectObject(memDc, hBitmap)

            Dim blend As Win32.BLENDFUNCTION
            Dim size As Win32.Size = New Win32.Size(bitmap.Width, bitmap.Height)
            Dim pointSource As Win32.Point = New Win32.Point(0, 0)
            ' Uses the form's current Left and Top, so the update does not move the window.
            Dim topPos As Win32.Point = New Win32.Point(Me.Left, Me.Top)

            blend = New Win32.BLENDFUNCTION
            blend.BlendOp = Win32.AC_SRC_OVER
            blend.BlendFlags = 0
            blend.SourceConstantAlpha = opacity
            blend.AlphaFormat = Win32.AC_SRC_ALPHA

            ' Any exception from UpdateLayeredWindow is dropped here, so the Finally cleanup and
            ' the region step below still run.
            Try
                Win32.UpdateLayeredWindow(Me.Handle, screenDC, topPos, size, memDc, pointSource, 0, blend, Win32.ULW_ALPHA)
            Catch ex As Exception
            End Try
        Finally
            Win32.ReleaseDC(IntPtr.Zero, screenDC)
            If hBitmap <> IntPtr.Zero Then
                Win32.SelectObject(memDc, hOldBitmap)
                Win32.DeleteObject(hBitmap)
            End If
            Win32.DeleteDC(memDc)
        End Try
        ' SetRegion adds one 1x1 rectangle for each pixel above the threshold, so callers pass
        ' regionchanged only when the shape changes.
        If regionchanged Then
            HitTest.Size = bitmap.Size
            SetRegion(bitmap)
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
    End Sub
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        'standared practice as how to make a borderless form, microsoft win32 stuff
        Get
            Dim cp As Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or 524288
            cp.ExStyle = cp.ExStyle Or 128
            Return cp
        End Get
    End Property

    Private Sub SetRegion(ByVal Bmp As Bitmap)
        Dim Path As New System.Drawing.Drawing2D.GraphicsPath
        Dim gr As Graphics = Me.CreateGraphics
        ' x starts at -1 so the first increment in the loop gives column 0.
        Dim x As Long = -1
        Dim y As Long
        Dim Arr() As Integer
        Dim lockReg As New Rectangle(0, 0, Bmp.Width, Bmp.Height)
        ' Each 32bpp pixel fills exactly 4 bytes, so a row has no padding and the pixels can be
        ' copied as Width*Height Integers.
        Dim bmpDATA As BitmapData = Bmp.LockBits(lockReg, Imaging.ImageLockMode.ReadWrite, Bmp.PixelFormat)
        Dim Scan0 As IntPtr = bmpDATA.Scan0
        Dim size As Integer = Bmp.Width * Bmp.Height
        ReDim Arr(size)
        System.Runtime.InteropServices.Marshal.Copy(Scan0, Arr, 0, size)

        Dim W As Integer = Bmp.Width
        Dim H As Integer = Bmp.Height

        ' With transbuff 0.5 this is 127.5, which VB rounds to even, giving 128; pixels need alpha
        ' of 129 or more to count.
        Dim TransLevel As Integer = transbuff * 255

        Dim alpha As Integer
        Dim pixel As Rectangle
        Dim i As Integer
        ' Walks the pixels in row order. For W = 3, i = 3 wraps x to 0 and y to 1, so the index
        ' W*y+x stays equal to i.
        For i = 0 To size - 1
            x += 1
            If x >= W Then
                x = 0
                y += 1
            End If
            ' Alpha is the top byte of an ARGB Integer. Shifting right keeps the sign, so the mask
            ' is needed: &H80FF0000 gives 128.
            alpha = Arr(W * y + x) >> 24 And &HFF
            If alpha > TransLevel Then
                pixel = New Rectangle(x, y, 1, 1)
                Path.AddRectangle(pixel)
            End If
        Next

        ' The region goes on HitTest, not on the form, so only HitTest's clickable area matches
        ' the visible pixels.
        HitTest.Region = New Region(Path)

        Bmp.UnlockBits(bmpDATA)
        gr.Dispose()
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Does not show the form. It parents HitTest into Owner, puts it at the top of the owner's
    ''' z-order with index 0, and sizes it to the form. An owner is required, otherwise an exception
    ''' is thrown.
    ''' </summary>
    Public Sub SafeShow()
        If firstshow Then
            If Me.Owner Is Nothing Then Throw New ApplicationException("You cannot show a BlendControl without first giving it a parent.")
            Me.HitTest.Parent = Me.Owner
            Me.Owner.Controls.SetChildIndex(Me.HitTest, 0)
            Me.HitTest.Size = Me.Size
            firstshow = False
        End If
    End Sub

    Public Sub UpdateLocation()
        Try
            ' Owner-relative position, because HitTest lives in the owner's client coordinates. If
            ' there is no owner, the exception path uses the form's own location.
            HitTest.Location = Me.Location - Me.Owner.Location
        Catch ex As Exception
            HitTest.Location = Me.Location
        End Try
    End Sub
End Class
