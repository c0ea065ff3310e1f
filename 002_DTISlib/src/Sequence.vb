''' <summary>
''' Plays an ordered list of bitmaps as an animation by moving a frame index on each timer tick or
''' on NextFrame and PreviousFrame calls, raising FrameChanged with the new index. LoopDirection
''' picks the stepping rule, and LoopFrequency decides whether timed playback stops after one pass.
''' The index, the ping-pong step dirmod and the firstinterval flag are shared by all three stepping
''' paths, so manual steps and timed steps continue from each other. A sequence comes from a list in
''' memory or from a binary file holding direction, frequency, frames per second and then the
''' bitmaps, the order SaveToFile writes. Reading goes through FrameFileBinder, which allows only
''' the types such a file holds.
''' </summary>
Public Class Sequence
    ''' <summary>
    ''' Positions are computed from iframes.Count - 1, so the list must be set before any step runs.
    ''' </summary>
    Private iframes As System.Collections.ArrayList = Nothing

    Private WithEvents timer As New Timer

    Public Event FrameChanged(ByVal Position As Integer)

    Private iloopdir As ilooptype = ilooptype.Fowards
    Private iloopfreq As ilooptype2 = ilooptype2.PlayForever

    ''' <summary>
    ''' These values are written into sequence files and the binder allows both enums by their full
    ''' type names, so renaming, moving or renumbering them changes how existing files read.
    ''' </summary>
    Enum ilooptype
        Fowards = 0
        Backwards = 1
        FowardsBackwards = 2
        BackwardsFowards = 3
    End Enum

    Enum ilooptype2
        PlayOnce = 0
        PlayForever = 1
    End Enum

    Property LoopDirection() As ilooptype
        Get
            Return Me.iloopdir
        End Get
        Set(ByVal Value As ilooptype)
            Me.iloopdir = Value
        End Set
    End Property
    Property LoopFrequency() As ilooptype2
        Get
            Return iloopfreq
        End Get
        Set(ByVal Value As ilooptype2)
            iloopfreq = Value
        End Set
    End Property
    ''' <summary>
    ''' The step of the ping-pong modes is +1 or -1, or briefly 0 on the first backwards-forwards
    ''' step; it persists between calls so a bounce keeps its direction.
    ''' </summary>
    Private dirmod As Double = 1

    Private firstinterval As Boolean = False
    Private paused As Boolean = False

    Private pos As Integer = 0

    Sub Start()
        ' A resume after Pause keeps the position and direction; only a start from a non-paused
        ' state counts as a new run and sets firstinterval.
        If paused = False Then
            firstinterval = True
        End If
        paused = False
        timer.Start()
    End Sub

    Sub NextFrame()
        Select Case LoopDirection
            Case ilooptype.Fowards
                ' Wraps past the last frame to the first, e.g. with 4 frames the order is 0, 1, 2,
                ' 3, 0.
                If pos = iframes.Count - 1 Then
                    pos = 0
                Else
                    pos += 1
                End If

            Case ilooptype.Backwards
                If pos = 0 Then
                    pos = iframes.Count - 1
                Else
                    pos -= 1
                End If

            Case ilooptype.FowardsBackwards
                ' Turns at either end, e.g. 3 frames starting at 0 with dirmod 1 run 1, 2, 1, 0,
                ' 1.
                If pos = iframes.Count - 1 Then dirmod = -1
                If pos = 0 Then dirmod = 1
                pos += dirmod

            Case ilooptype.BackwardsFowards
                ' On the first step after Start the index jumps to the last frame and the end
                ' check below then sets dirmod to -1, so with 5 frames the first frame shown is 3.
                If firstinterval Then
                    dirmod = 0
                    pos = iframes.Count - 1
                End If

                If pos = iframes.Count - 1 Then dirmod = -1
                If pos = 0 Then dirmod = 1
                pos += dirmod
        End Select
        firstinterval = False

        RaiseEvent FrameChanged(pos)
    End Sub

    Sub PreviousFrame()
        Select Case LoopDirection
            Case ilooptype.Fowards
                If pos = 0 Then
                    pos = 0
                Else
                    pos -= 1
                End If

            Case ilooptype.Backwards
                If pos = iframes.Count - 1 Then
                    pos = 0
                Else
                    pos += 1
                End If

            Case ilooptype.FowardsBackwards
                ' Subtracting dirmod moves against the current ping-pong direction; at either end
                ' the direction is set so that the step turns back into the frames.
                If pos = iframes.Count - 1 Then dirmod = 1
                If pos = 0 Then dirmod = -1
                pos -= dirmod

            Case ilooptype.BackwardsFowards
                If firstinterval Then
                    dirmod = 0
                    pos = iframes.Count - 1
                End If

                If pos = iframes.Count - 1 Then dirmod = 1
                If pos = 0 Then dirmod = -1
                pos -= dirmod
        End Select
        firstinterval = False

        RaiseEvent FrameChanged(pos)
    End Sub

    Sub Pause()
        paused = True
        timer.Stop()
    End Sub

    Private Sub timetochange(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        ' A sequence set to play once stops on the step that would start its loop over, keeping the
        ' frame it reached; the first step after Start begins a new run instead.
        Dim once As Boolean = iloopfreq = ilooptype2.PlayOnce And Not firstinterval
        Select Case LoopDirection
            Case ilooptype.Fowards
                If once And pos = iframes.Count - 1 Then timer.Stop() : Return
                If pos = iframes.Count - 1 Then
                    pos = 0
                Else
                    pos += 1
                End If

            Case ilooptype.Backwards
                If once And pos = 0 Then timer.Stop() : Return
                If pos = 0 Then
                    pos = iframes.Count - 1
                Else
                    pos -= 1
                End If

            Case ilooptype.FowardsBackwards
                ' The ping-pong stops after a full there-and-back, e.g. 3 frames from 0 show 1, 2,
                ' 1, 0 and the next tick stops.
                If once And pos = 0 And dirmod = -1 Then timer.Stop() : Return
                If pos = iframes.Count - 1 Then dirmod = -1
                If pos = 0 Then dirmod = 1
                pos += dirmod

            Case ilooptype.BackwardsFowards
                If firstinterval Then
                    dirmod = 0
                    pos = iframes.Count - 1
                End If

                ' Stops once playback has come back up to the last frame, e.g. 3 frames show 1, 0,
                ' 1, 2 and the next tick stops.
                If once And pos = iframes.Count - 1 And dirmod = 1 Then timer.Stop() : Return
                If pos = iframes.Count - 1 Then dirmod = -1
                If pos = 0 Then dirmod = 1
                pos += dirmod
        End Select
        firstinterval = False

        RaiseEvent FrameChanged(pos)
    End Sub

    ''' <summary>
    ''' The interval is whole milliseconds, so the rate round-trips only approximately: setting 30
    ''' gives 1000 / 30 = 33.3, stored as 33, which reads back as 1000 / 33 = 30.3, returned as 30.
    ''' </summary>
    Property FramesPerSecond() As Long
        Get
            Return 1000 / timer.Interval
        End Get
        Set(ByVal Value As Long)
            timer.Interval = 1000 / Value
        End Set
    End Property

    Default Property Frame(ByVal index As Integer) As Bitmap
        Get
            ' Indexes straight into the list, so an index outside 0 to Count - 1 throws from
            ' ArrayList.
            Return Frames.Item(index)
        End Get
        Set(ByVal Value As Bitmap)
            Frames.Item(index) = Value
        End Set
    End Property

    Property Position() As Integer
        Get
            Return pos
        End Get
        Set(ByVal Value As Integer)
            ' The value is stored and announced without a range check, and the next step or
            ' CurrentFrame works from it.
            pos = Value
            RaiseEvent FrameChanged(Value)
        End Set
    End Property

    ReadOnly Property CurrentFrame() As Bitmap
        Get
            Return Frame(pos)
        End Get
    End Property

    ReadOnly Property Frames() As System.Collections.ArrayList
        Get
            ' Returns the list itself, so changes made through it are seen by playback.
            Return iframes
        End Get
    End Property

    Sub New(ByVal Frames As System.Collections.ArrayList)
        ' Keeps the caller's list rather than a copy; the loop settings stay at their defaults.
        Me.iframes = Frames
    End Sub

    Sub New(ByVal DTISfile As String)
        ' Opens the file for reading only, so a read-only file, or one that others are reading,
        ' still loads. The file is closed whether or not it reads well.
        Dim fs As New IO.FileStream(DTISfile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Try
            Dim f As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            f.Binder = New FrameFileBinder()
            ' The list holds the three header values and then the bitmaps, in the order SaveToFile
            ' writes them.
            Dim readarray As System.Collections.ArrayList = f.Deserialize(fs)
            Me.iloopdir = readarray.Item(0)
            Me.iloopfreq = readarray.Item(1)
            ' Going through the property sets the timer interval from the stored rate.
            Me.FramesPerSecond = readarray.Item(2)
            ' Each Remove drops the current first entry, since index 0 is its first match, e.g.
            ' [dir, freq, fps, b1, b2] becomes [b1, b2].
            readarray.Remove(readarray.Item(0))
            readarray.Remove(readarray.Item(0))
            readarray.Remove(readarray.Item(0))
            Me.iframes = readarray
        Finally
            fs.Close()
        End Try
    End Sub

    Sub New(ByVal DTISresource As Microsoft.Win32.SafeHandles.SafeFileHandle)
        ' Reads the same layout as the path constructor, from an already opened handle.
        Dim fs As New IO.FileStream(DTISresource, IO.FileAccess.Read)
        Try
            Dim f As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            f.Binder = New FrameFileBinder()
            Dim readarray As System.Collections.ArrayList = f.Deserialize(fs)
            Me.iloopdir = readarray.Item(0)
            Me.iloopfreq = readarray.Item(1)
            Me.FramesPerSecond = readarray.Item(2)
            readarray.Remove(readarray.Item(0))
            readarray.Remove(readarray.Item(0))
            readarray.Remove(readarray.Item(0))
            Me.iframes = readarray
        Finally
            fs.Close()
        End Try
    End Sub

    Sub SaveToFile(ByVal path As String, ByVal filemode As IO.FileMode)
        ' FileShare.None keeps other readers and writers out while writing; the given mode decides
        ' how an existing or missing file is handled.
        Dim fs As New IO.FileStream(path, filemode, IO.FileAccess.ReadWrite, IO.FileShare.None)
        Try
            Dim f As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' Copies the frame list so inserting the header does not change the frames this
            ' sequence plays.
            Dim writeout As New System.Collections.ArrayList(Me.Frames)
            ' The header order here must match the reading order in both file constructors.
            writeout.Insert(0, Me.LoopDirection)
            writeout.Insert(1, Me.LoopFrequency)
            writeout.Insert(2, Me.FramesPerSecond)
            f.Serialize(fs, writeout)
        Finally
            fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Allows only the types that a sequence file written by SaveToFile contains. Any other type
    ''' name stops deserialization with an exception. PelroRo reads sequence files through it too.
    ''' </summary>
    Public Class FrameFileBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Only the type name decides; the assembly name is not checked.
            Select Case typeName
                Case "System.Collections.ArrayList", "System.Drawing.Bitmap", _
                     "DTISlib.Sequence+ilooptype", "DTISlib.Sequence+ilooptype2"
                    ' Returning Nothing lets the formatter resolve an allowed type by its default
                    ' rules, so this switch only gates on the name.
                    Return Nothing
            End Select
            Throw New System.Runtime.Serialization.SerializationException("Unexpected type in sequence file: " & typeName)
        End Function
    End Class

End Class
