''' <summary>
''' Groups BlendObject members and passes show, hide, z-order and move calls on to each one. Each
''' member is dispatched by its Type tag and converted with BlendObject's accessor functions, and
''' nested groups repeat the same steps for their own members. BlendObject only holds the tag; its
''' accessors return the same instance converted to the requested class, and the conversion fails at
''' run time if the instance is not of that class.
''' </summary>
Public Class BlendGroup
    Inherits BlendObject

    ''' <summary>
    ''' Members may be controls, hosts or other groups; Type decides how each one is handled.
    ''' </summary>
    Private icontrols As BlendControlCollection
    ''' <summary>
    ''' Starts at (0,0), so the first Location set moves every member by the full new value.
    ''' </summary>
    Private iloc As Point

    Public Sub New()
        icontrols = New BlendControlCollection
        ' Tags this instance so that a parent group sends it down the group branch.
        Type = ObjectType.BlendGroup
    End Sub

    Public ReadOnly Property Controls() As BlendControlCollection
        Get
            Return icontrols
        End Get
    End Property

    Public Sub Hide()
        ' Members whose Type is none of the three checked values are skipped.
        For Each ob As BlendObject In Me.Controls
            If ob.Type = ObjectType.BlendControl Then ob.BlendControl().Hide()
            If ob.Type = ObjectType.WindowsControlHost Then ob.WindowsControlHost().Hide()
            If ob.Type = ObjectType.BlendGroup Then ob.BlendGroup().Hide()
        Next
    End Sub
    Public Overrides ReadOnly Property SubType() As String
        Get
            Return "BlendGroup"
        End Get
    End Property
    Public Sub Show()
        For Each ob As BlendObject In Me.Controls
            If ob.Type = ObjectType.BlendControl Then ob.BlendControl().Show()
            If ob.Type = ObjectType.WindowsControlHost Then ob.WindowsControlHost().Show()
            If ob.Type = ObjectType.BlendGroup Then ob.BlendGroup().Show()
        Next
    End Sub

    ''' <summary>
    ''' Members are brought forward in collection order, so the last member ends up in front and the
    ''' group's own order is kept.
    ''' </summary>
    Public Sub BringToFront()
        For Each ob As BlendObject In Me.Controls
            If ob.Type = ObjectType.BlendControl Then ob.BlendControl().BringToFront()
            If ob.Type = ObjectType.WindowsControlHost Then ob.WindowsControlHost().BringToFront()
            If ob.Type = ObjectType.BlendGroup Then ob.BlendGroup().BringToFront()
        Next
    End Sub

    ''' <summary>
    ''' Members are sent back from the last to the first, so the first member ends up at the very
    ''' back and the group keeps its own stacking order.
    ''' </summary>
    Public Sub SendToBack()
        For i As Integer = Me.Controls.Count - 1 To 0 Step -1
            Dim ob As BlendObject = Me.Controls(i)
            If ob.Type = ObjectType.BlendControl Then ob.BlendControl().SendToBack()
            If ob.Type = ObjectType.WindowsControlHost Then ob.WindowsControlHost().SendToBack()
            If ob.Type = ObjectType.BlendGroup Then ob.BlendGroup().SendToBack()
        Next
    End Sub

    ''' <summary>
    ''' Each member moves up one step on its own, so members do not pass one another as a block.
    ''' </summary>
    Public Sub BringForward()
        For Each ob As BlendObject In Me.Controls
            If ob.Type = ObjectType.BlendControl Then ob.BlendControl().BringForward()
            If ob.Type = ObjectType.WindowsControlHost Then ob.WindowsControlHost().BringForward()
            If ob.Type = ObjectType.BlendGroup Then ob.BlendGroup().BringForward()
        Next
    End Sub

    Public Sub SendBackward()
        For Each ob As BlendObject In Me.Controls
            If ob.Type = ObjectType.BlendControl Then ob.BlendControl().SendBackward()
            If ob.Type = ObjectType.WindowsControlHost Then ob.WindowsControlHost().SendBackward()
            If ob.Type = ObjectType.BlendGroup Then ob.BlendGroup().SendBackward()
        Next
    End Sub

    Public Property Location() As Point
        Get
            Return iloc
        End Get
        Set(ByVal value As Point)
            ' Each member moves by the change in the group's location, so setting (10,10) twice moves
            ' members once.
            Dim moved As New Size(value.X - iloc.X, value.Y - iloc.Y)
            ' iloc is stored before the loop; a nested group then works out its own change from
            ' its own iloc.
            iloc = value
            For Each ob As BlendObject In Me.Controls
                If ob.Type = ObjectType.BlendControl Then ob.BlendControl().Location = ob.BlendControl().Location + moved
                If ob.Type = ObjectType.WindowsControlHost Then ob.WindowsControlHost().Location = ob.WindowsControlHost().Location + moved
                If ob.Type = ObjectType.BlendGroup Then ob.BlendGroup().Location = ob.BlendGroup().Location + moved
            Next
        End Set
    End Property

End Class


Public Class BlendObject
    ''' <summary>
    ''' Tag set by subclass constructors, for example BlendGroup's, which the group dispatch reads.
    ''' </summary>
    Private ot As ObjectType
    ''' <summary>
    ''' Returns this same instance converted to BlendGroup; it throws at run time if the instance is
    ''' some other class.
    ''' </summary>
    Public Function BlendGroup() As BlendGroup
        Return Me
    End Function

    Public Property Type() As ObjectType
        Get
            Return Me.ot
        End Get
        Set(ByVal value As ObjectType)
            Me.ot = value
        End Set
    End Property
    ''' <summary>
    ''' Subclasses override this with their own name, as BlendGroup does with "BlendGroup".
    ''' </summary>
    Public Overridable ReadOnly Property SubType() As String
        Get
            Return "BlendObject"
        End Get
    End Property
    Public Function WindowsControlHost() As WindowsControlHost
        Return Me
    End Function

    ''' <summary>
    ''' Same conversion as BlendGroup(), used when Type says BlendControl.
    ''' </summary>
    Public Function BlendControl() As BlendControl
        Return Me
    End Function

End Class
