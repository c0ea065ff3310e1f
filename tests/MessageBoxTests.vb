Imports PelroRo
Imports PelroRo.Functions

Public Class MessageBoxTests
    ''' <summary>
    ''' Answers the box as a person would: a click on the hit-test control at a place of the
    ''' default skin, a click on the close button, or Enter.
    ''' </summary>
    Private Function Press(ByVal box As Form, ByVal what As String) As Boolean
        ' Each place is the top-left corner of a hit-test control in the default skin. The rows
        ' below show that "first" is always the rightmost button, at x = 235. With one button it
        ' is Ok. With two, "first" is Cancel and "second" is Ok. With three, Yes, No and Cancel
        ' run left to right from "third" to "first".
        Dim at As New Dictionary(Of String, Point) From {{"first", New Point(235, 127)}, {"second", New Point(154, 127)}, {"third", New Point(73, 127)}, {"close", New Point(296, 10)}}
        If what = "enter" Then
            Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Enter))
        Else
            ' First throws if no control sits exactly at that place, so a skin whose buttons sit
            ' elsewhere fails here instead of pressing the wrong button.
            Dim hit = box.Controls.Cast(Of Control).First(Function(c) c.Location = at(what))
            If what = "close" Then
                ' The close button is answered with a left mouse click at (2, 2) inside it, while
                ' the other buttons get a plain OnClick.
                Raise(hit, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
            Else
                Raise(hit, "OnClick", EventArgs.Empty)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' The last column is the count of visible controls on the box: 4 with one button, 5 with two
    ''' and 6 with three. That is one per button plus three others. Close answers Ok on an Ok box
    ''' and Cancel on the boxes that have Cancel.
    ''' </summary>
    <Theory>
    <InlineData(MessageBoxStyle.Ok, "first", MsgboxResult.Ok, 4)>
    <InlineData(MessageBoxStyle.Ok, "enter", MsgboxResult.Ok, 4)>
    <InlineData(MessageBoxStyle.Ok, "close", MsgboxResult.Ok, 4)>
    <InlineData(MessageBoxStyle.OkCancel, "second", MsgboxResult.Ok, 5)>
    <InlineData(MessageBoxStyle.OkCancel, "first", MsgboxResult.Cancel, 5)>
    <InlineData(MessageBoxStyle.OkCancel, "close", MsgboxResult.Cancel, 5)>
    <InlineData(MessageBoxStyle.YesNo, "second", MsgboxResult.Yes, 5)>
    <InlineData(MessageBoxStyle.YesNo, "first", MsgboxResult.No, 5)>
    <InlineData(MessageBoxStyle.YesNoCancel, "third", MsgboxResult.Yes, 6)>
    <InlineData(MessageBoxStyle.YesNoCancel, "second", MsgboxResult.No, 6)>
    <InlineData(MessageBoxStyle.YesNoCancel, "first", MsgboxResult.Cancel, 6)>
    <InlineData(MessageBoxStyle.YesNoCancel, "close", MsgboxResult.Cancel, 6)>
    Sub ReturnsTheButtonPressed(ByVal style As MessageBoxStyle, ByVal what As String, ByVal expected As MsgboxResult, ByVal parts As Integer)
        Dim title As String = Nothing, shown = 0
        ' The answer is handed over before MsgBox is called. The title and visible count it
        ' records are checked only after MsgBox returns.
        AnswerModal(Function(box)
                        title = box.Text
                        shown = box.Controls.Cast(Of Control).Count(Function(c) c.Visible)
                        Return Press(box, what)
                    End Function)
        Assert.Equal(expected, Functions.MsgBox("Prompt", style, "Title"))
        Assert.Equal("Title", title)
        Assert.Equal(parts, shown)
    End Sub

    <Fact>
    Sub ABoxClosedWithoutAButtonAnswersNone()
        ' Enter on a box of the default style answers Ok, the same as its single button.
        AnswerModal(Function(box) Press(box, "enter"))
        Assert.Equal(MsgboxResult.Ok, Functions.MsgBox("Prompt"))
        ' Dismiss ends the YesNo box without a button, and the result is None rather than No.
        AnswerModal(AddressOf Dismiss)
        Assert.Equal(MsgboxResult.None, Functions.MsgBox("Prompt", MessageBoxStyle.YesNo, "Title"))
    End Sub

    <Fact>
    Sub UsesTheSkinACallerSets()
        Dim own = MessageBoxSkin
        Dim skin As New InterfaceSkin
        ' Every public field is copied from the current skin, so the new skin differs only in the
        ' glyph and the default button place set below.
        For Each f In GetType(InterfaceSkin).GetFields()
            f.SetValue(skin, f.GetValue(own))
        Next
        ' The 200 x 120 glyph becomes the box size, which is checked after MsgBox returns.
        skin.WindowGlyph = Solid(200, 120, Color.Navy)
        skin.DefaultButtonLocation = New Point(100, 80)
        MessageBoxSkin = skin
        ' The shared skin is put back even when an assertion fails, so later boxes keep the
        ' default places that Press relies on.
        Try
            Dim size As Size
            AnswerModal(Function(box)
                            size = box.Size
                            Raise(box.Controls.Cast(Of Control).First(Function(c) c.Location = New Point(100, 80)), "OnClick", EventArgs.Empty)
                            Return True
                        End Function)
            Assert.Equal(MsgboxResult.Ok, Functions.MsgBox("Prompt"))
            Assert.Equal(New Size(200, 120), size)
        Finally
            MessageBoxSkin = own
        End Try
    End Sub

    <Fact>
    Sub FadeEndsTheFormAndItsChildrenAtTheTarget()
        Dim form As New BlendForm(Solid(20, 20, Color.Blue))
        Dim bc = Placed(form)
        ' Each Fade call here ends with the form and its child at the level asserted after it: 0.9
        ' for this call, 0 for the one-number call and 1 for the bare call.
        Effects.Fade(form, 0.07, 0.1, 0.9)
        Assert.Equal(0.9, form.Opacity, 6)
        Assert.Equal(0.9, bc.Opacity, 6)
        Effects.Fade(form, 0.3)
        Assert.Equal(0.0, form.Opacity, 6)
        Assert.Equal(0.0, bc.Opacity, 6)
        Effects.Fade(form)
        Assert.Equal(1.0, form.Opacity, 6)
        Assert.Equal(1.0, bc.Opacity, 6)
    End Sub
End Class
