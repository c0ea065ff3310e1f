Imports System.Runtime.InteropServices

''' <summary>
''' The Windows calls behind the layered windows: device contexts and UpdateLayeredWindow for
''' painting, and ShowWindow and SetWindowPos for showing a window and moving it in the z-order.
''' </summary>
Public Class Win32
    Public Const AC_SRC_OVER As Byte = 0
    Public Const AC_SRC_ALPHA As Byte = 1
    Public Const ULW_ALPHA As Int32 = 2

    Private Const SW_SHOWNOACTIVATE As Int32 = 4
    Private Const GW_HWNDNEXT As Int32 = 2
    Private Const GW_HWNDPREV As Int32 = 3
    Private Const SWP_NOSIZE As Int32 = &H1
    Private Const SWP_NOMOVE As Int32 = &H2
    Private Const SWP_NOACTIVATE As Int32 = &H10
    Private Shared ReadOnly HWND_TOP As IntPtr = New IntPtr(0)
    Private Shared ReadOnly HWND_BOTTOM As IntPtr = New IntPtr(1)

    Public Enum WindowStyles As Int32
        WS_EX_TRANSPARENT = &H20
    End Enum

    <StructLayout(LayoutKind.Sequential)>
    Public Structure Point
        Public x As Int32
        Public y As Int32
        Public Sub New(ByVal x As Int32, ByVal y As Int32)
            Me.x = x
            Me.y = y
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure Size
        Public cx As Int32
        Public cy As Int32
        Public Sub New(ByVal cx As Int32, ByVal cy As Int32)
            Me.cx = cx
            Me.cy = cy
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure BLENDFUNCTION
        Public BlendOp As Byte
        Public BlendFlags As Byte
        Public SourceConstantAlpha As Byte
        Public AlphaFormat As Byte
    End Structure

    Public Declare Function UpdateLayeredWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal hdcDst As IntPtr, ByRef pptDst As Point, ByRef psize As Size, ByVal hdcSrc As IntPtr, ByRef pprSrc As Point, ByVal crKey As Int32, ByRef pblend As BLENDFUNCTION, ByVal dwFlags As Int32) As Boolean
    Public Declare Function GetDC Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    Public Declare Function ReleaseDC Lib "user32" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Int32
    Public Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hDC As IntPtr) As IntPtr
    Public Declare Function DeleteDC Lib "gdi32" (ByVal hdc As IntPtr) As Boolean
    Public Declare Function SelectObject Lib "gdi32" (ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Public Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Boolean
    Private Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Int32) As Boolean
    Private Declare Function GetWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal uCmd As Int32) As IntPtr
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Int32, ByVal Y As Int32, ByVal cx As Int32, ByVal cy As Int32, ByVal uFlags As Int32) As Boolean

    ''' <summary>
    ''' Shows the window without taking the focus from the active one.
    ''' </summary>
    Public Sub iSafeShowWindow(ByVal hwnd As IntPtr)
        ShowWindow(hwnd, SW_SHOWNOACTIVATE)
    End Sub

    Public Sub iBringToFront(ByVal c As Control)
        Place(c, HWND_TOP)
    End Sub

    Public Sub iSendToBack(ByVal c As Control)
        Place(c, HWND_BOTTOM)
    End Sub

    ''' <summary>
    ''' Moves the window one place up: behind the window that was two above it, or to the top.
    ''' </summary>
    Public Sub iBringForward(ByVal c As Control)
        Dim above As IntPtr = GetWindow(c.Handle, GW_HWNDPREV)
        If above = IntPtr.Zero Then Return
        Dim twoabove As IntPtr = GetWindow(above, GW_HWNDPREV)
        Place(c, If(twoabove = IntPtr.Zero, HWND_TOP, twoabove))
    End Sub

    ''' <summary>
    ''' Moves the window one place down, behind the window that was below it.
    ''' </summary>
    Public Sub iSendBackward(ByVal c As Control)
        Dim below As IntPtr = GetWindow(c.Handle, GW_HWNDNEXT)
        If below <> IntPtr.Zero Then Place(c, below)
    End Sub

    Private Sub Place(ByVal c As Control, ByVal insertafter As IntPtr)
        SetWindowPos(c.Handle, insertafter, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE Or SWP_NOACTIVATE)
    End Sub
End Class
