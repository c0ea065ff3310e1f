Imports System.IO

Module Helpers
    ''' <summary>Runs the message loop until the condition holds or the time runs out.</summary>
    Function Pump(ByVal until As Func(Of Boolean), Optional ByVal ms As Integer = 3000) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do Until until()
            If sw.ElapsedMilliseconds > ms Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(2)
        Loop
        Return True
    End Function

    Function TempPath(ByVal name As String) As String
        Dim d = Path.Combine(Path.GetTempPath(), "pelroro-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return Path.Combine(d, name)
    End Function

    Function Solid(ByVal w As Integer, ByVal h As Integer, ByVal c As Color) As Bitmap
        Dim b As New Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb)
        Using g = Graphics.FromImage(b)
            g.Clear(c)
        End Using
        Return b
    End Function

    ''' <summary>A BlendControl on form, painted with glyph (a small red square by default).</summary>
    Function Placed(ByVal form As PelroRo.BlendForm, Optional ByVal glyph As Bitmap = Nothing) As PelroRo.BlendControl
        Dim bc As New PelroRo.BlendControl
        bc.Parent = form
        bc.Paint(If(glyph, Solid(5, 5, Color.Red)), True)
        Return bc
    End Function

    ''' <summary>Saves a sequence of n frames at fps frames per second and gives its path.</summary>
    Function SavedSequence(ByVal n As Integer, ByVal fps As Long) As String
        Dim s As New DTISlib.Sequence(Frames(n))
        s.FramesPerSecond = fps
        Dim p = TempPath("s.dtis")
        s.SaveToFile(p, FileMode.CreateNew)
        Return p
    End Function

    ''' <summary>A sequence file whose list holds a type that no sequence file has.</summary>
    Function ForeignSequence() As String
        Dim p = TempPath("bad.dtis")
        Using fs As New FileStream(p, FileMode.CreateNew)
            Dim bad As New ArrayList From {DTISlib.Sequence.ilooptype.Fowards, DTISlib.Sequence.ilooptype2.PlayOnce, 10L, New Hashtable}
            Dim f As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            f.Serialize(fs, bad)
        End Using
        Return p
    End Function

    Function Frames(ByVal n As Integer) As ArrayList
        Dim l As New ArrayList
        For i = 0 To n - 1
            l.Add(Solid(4, 2, Color.FromArgb(255, i * 60, 0, 0)))
        Next
        Return l
    End Function
End Module

Module Dialogs
    ''' <summary>
    ''' Answers the next modal box that opens on this thread: a timer ticks inside its message loop
    ''' and, once the box has been open for a tick, hands it to answer, until answer returns True.
    ''' </summary>
    Function AnswerModal(ByVal answer As Func(Of Form, Boolean)) As Timer
        Dim t As New Timer With {.Interval = 50}
        Dim box As Form = Nothing
        AddHandler t.Tick, Sub()
                               Dim open = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                               If open IsNot Nothing AndAlso open Is box AndAlso answer(box) Then t.Stop()
                               box = open
                           End Sub
        t.Start()
        Return t
    End Function

    Function Dismiss(ByVal box As Form) As Boolean
        box.Close()
        Return True
    End Function

    Function Member(ByVal obj As Object, ByVal name As String) As Object
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim t = obj.GetType()
        Do
            Dim p = t.GetProperty(name, flags)
            If p IsNot Nothing Then Return p.GetValue(obj)
            Dim f = t.GetField(name, flags)
            If f IsNot Nothing Then Return f.GetValue(obj)
            t = t.BaseType
        Loop
    End Function

    Sub Raise(ByVal obj As Object, ByVal onEvent As String, ByVal e As EventArgs)
        Dim t = obj.GetType()
        Dim m As Reflection.MethodInfo
        Do
            m = t.GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing)
            t = t.BaseType
        Loop While m Is Nothing
        m.Invoke(obj, {e})
    End Sub
End Module
