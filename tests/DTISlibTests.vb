Imports System.IO
Imports DTISlib

Public Class DTISlibTests
    <Fact>
    Sub SaveThenLoadKeepsSettingsAndFrames()
        Dim s As New Sequence(Frames(3))
        s.LoopDirection = Sequence.ilooptype.Backwards
        s.LoopFrequency = Sequence.ilooptype2.PlayOnce
        s.FramesPerSecond = 20
        Dim p = TempPath("a.dtis")
        s.SaveToFile(p, FileMode.CreateNew)

        Dim l As Sequence
        ' The file is held open with read-only sharing during the load, so loading succeeds only
        ' if the constructor opens the path for reading alone.
        Using reader As New FileStream(p, FileMode.Open, FileAccess.Read, FileShare.Read)
            l = New Sequence(p)
        End Using
        Assert.Equal(Sequence.ilooptype.Backwards, l.LoopDirection)
        Assert.Equal(Sequence.ilooptype2.PlayOnce, l.LoopFrequency)
        Assert.Equal(20L, l.FramesPerSecond)
        Assert.Equal(3, l.Frames.Count)
        ' Frames(n) gives 4x2 frames whose red channel is 60 per index, so frame 2 of three has
        ' red 120.
        Assert.Equal(120, l.Frame(2).GetPixel(1, 1).R)
        Assert.Equal(3, s.Frames.Count)
    End Sub

    <Fact>
    Sub LoadsFromAnOpenFileHandle()
        Dim p = SavedSequence(2, 10)
        Using fs As New FileStream(p, FileMode.Open, FileAccess.Read)
            Dim l As New Sequence(fs.SafeFileHandle)
            Assert.Equal(2, l.Frames.Count)
            Assert.Equal(10L, l.FramesPerSecond)
        End Using
    End Sub

    <Fact>
    Sub FileHoldingAnotherTypeIsRefusedAndLeftClosed()
        Dim p = ForeignSequence()
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() New Sequence(p))
        ' Opening with FileShare.None succeeds only if the refused load has already released its
        ' handle.
        Using again As New FileStream(p, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
    End Sub

    ''' <summary>
    ''' With three frames each step raises one FrameChanged, so the number of steps is the length of
    ''' the expected order; Fowards wraps 2 to 0, Backwards wraps 0 to 2, and both bouncing modes
    ''' turn at frames 0 and 2, with PreviousFrame giving the same order as NextFrame.
    ''' </summary>
    <Theory>
    <InlineData(Sequence.ilooptype.Fowards, False, "1,2,0,1")>
    <InlineData(Sequence.ilooptype.Backwards, False, "2,1,0,2")>
    <InlineData(Sequence.ilooptype.FowardsBackwards, False, "1,2,1,0,1")>
    <InlineData(Sequence.ilooptype.BackwardsFowards, False, "1,0,1,2,1")>
    <InlineData(Sequence.ilooptype.FowardsBackwards, True, "1,2,1,0,1")>
    <InlineData(Sequence.ilooptype.BackwardsFowards, True, "1,0,1,2,1")>
    Sub StepsFollowTheLoopDirectionAndTurnAtTheEnds(ByVal dir As Sequence.ilooptype, ByVal back As Boolean, ByVal order As String)
        Dim s As New Sequence(Frames(3))
        s.LoopDirection = dir
        Dim seen As New List(Of Integer)
        AddHandler s.FrameChanged, Sub(p) seen.Add(p)
        ' Neither Start nor Pause may add to seen, since the expected list holds exactly one entry
        ' per step.
        s.Start()
        s.Pause()
        For i = 1 To order.Split(","c).Length
            If back Then s.PreviousFrame() Else s.NextFrame()
        Next
        Assert.Equal(order, String.Join(",", seen))
        Assert.Equal(seen.Last, s.Position)
        Assert.Same(s.Frame(seen.Last), s.CurrentFrame)
    End Sub

    <Fact>
    Sub TimerPlaysAtTheRateUntilPaused()
        Dim s As New Sequence(Frames(3))
        s.FramesPerSecond = 50
        Dim seen As New List(Of Integer)
        AddHandler s.FrameChanged, Sub(p) seen.Add(p)
        s.Start()
        Assert.True(Pump(Function() seen.Count >= 4))
        s.Pause()
        Assert.Equal("1,2,0,1", String.Join(",", seen.Take(4)))
        Dim n = seen.Count
        ' At 50 frames per second a frame lasts 20 ms, so 200 ms of pumping after Pause leaves
        ' time for about ten frames, none of which may arrive.
        Pump(Function() False, 200)
        Assert.Equal(n, seen.Count)
    End Sub

    ''' <summary>
    ''' Under PlayOnce a run stops where the loop would start over; Fowards from 0 shows 1,2 and a
    ''' second Start replays 0,1,2, while the other directions repeat their run. The extra 150 ms
    ''' shows nothing arrives after the stop.
    ''' </summary>
    <Theory>
    <InlineData(Sequence.ilooptype.Fowards, "1,2", "0,1,2")>
    <InlineData(Sequence.ilooptype.Backwards, "2,1,0", "2,1,0")>
    <InlineData(Sequence.ilooptype.FowardsBackwards, "1,2,1,0", "1,2,1,0")>
    <InlineData(Sequence.ilooptype.BackwardsFowards, "1,0,1,2", "1,0,1,2")>
    Sub PlayOnceStopsWhereTheLoopWouldStartOverAndStartPlaysItAgain(ByVal dir As Sequence.ilooptype, ByVal run As String, ByVal again As String)
        Dim s As New Sequence(Frames(3))
        s.LoopDirection = dir
        s.LoopFrequency = Sequence.ilooptype2.PlayOnce
        s.FramesPerSecond = 50
        Dim seen As New List(Of Integer)
        AddHandler s.FrameChanged, Sub(p) seen.Add(p)
        ' seen is never cleared, so the second round expects both runs joined.
        For Each expected In {run, run & "," & again}
            s.Start()
            Pump(Function() seen.Count >= expected.Split(","c).Length)
            Pump(Function() False, 150)
            Assert.Equal(expected, String.Join(",", seen))
        Next
    End Sub

    <Fact>
    Sub PreviousFrameAtZeroGoingForwardsStaysAtZero()
        Dim s As New Sequence(Frames(3))
        ' With the default direction, PreviousFrame at 0 stays at 0 instead of wrapping, while
        ' from 2 it moves to 1.
        s.PreviousFrame()
        Assert.Equal(0, s.Position)
        s.Position = 2
        s.PreviousFrame()
        Assert.Equal(1, s.Position)
    End Sub
End Class
