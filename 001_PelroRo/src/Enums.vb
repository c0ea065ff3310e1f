''' <summary>
''' Shared option lists for animation repeat mode, object kind and window state.
''' </summary>
Public Enum AnimationType As Integer
    PlayForever = 0
    PlayOnce = 1
End Enum

Public Enum ObjectType As Integer
    BlendControl = 0
    WindowsControlHost = 1
    BlendGroup = 2
End Enum

Public Enum WindowState As Integer
    Minimized = 1
    Normal = 0
End Enum
