''' <summary>
''' Fades a BlendForm by stepping its GlobalOpacity from a starting value toward a finish value by a
''' fixed increment, clamping so the last step lands exactly on the finish. The shorter overloads
''' read the form's Opacity to choose the direction: below 0.9 fades up to 1.0, otherwise down to
''' 0.0. The one-argument version uses a step of 0.06. All of them run synchronously on the calling
''' thread.
''' </summary>
Public Module Effects
    ''' <summary>
    ''' Example: start 0.2, finish 1.0 and step 0.3 set 0.2, 0.5, 0.8, then 1.0. Exceptions from
    ''' setting GlobalOpacity are swallowed, and equal start and finish values do nothing.
    ''' </summary>
    Public Sub Fade(ByVal base As BlendForm, ByVal Increment As Double, ByVal StartingOpacity As Double, ByVal FinishOpacity As Double)
        If StartingOpacity < FinishOpacity Then
            base.GlobalOpacity = StartingOpacity
            Dim p As Double = base.GlobalOpacity
            While base.GlobalOpacity < FinishOpacity
                Try
                    base.GlobalOpacity = Math.Min(p, FinishOpacity)
                Catch ex As Exception
                End Try
                p += Increment
            End While
        ElseIf StartingOpacity > FinishOpacity Then
            base.GlobalOpacity = StartingOpacity
            Dim p As Double = base.GlobalOpacity
            While base.GlobalOpacity > FinishOpacity
                Try
                    base.GlobalOpacity = Math.Max(p, FinishOpacity)
                Catch ex As Exception
                End Try
                p -= Increment
            End While
        End If

    End Sub

    Public Sub Fade(ByVal base As BlendForm, ByVal Increment As Double)
        Dim finval As Double = 1.0
        Dim sval As Double = base.Opacity
        If sval < 0.9 Then
            finval = 1.0
        Else
            finval = 0.0
        End If
        Fade(base, Increment, sval, finval)

    End Sub

    Public Sub Fade(ByVal base As BlendForm)
        Dim finval As Double = 1.0
        Dim sval As Double = base.Opacity
        If sval < 0.9 Then
            finval = 1.0
        Else
            finval = 0.0
        End If
        Fade(base, 0.06, sval, finval)

    End Sub

End Module
