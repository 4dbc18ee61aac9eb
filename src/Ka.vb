''' <summary>
''' A sprite that keeps moving in one of four directions and turns clockwise either when trigger 0
''' is released or, with no press, after TURN calls to MoveEx.
''' </summary>
Public Class Ka

    Inherits Sprite

    Dim dirc As Integer
    Dim VX() As Integer
    Dim VY() As Integer
    Dim tim As Integer
    Dim push As Boolean

    Const SPEED As Integer = 3
    Const TURN As Integer = 20

    Sub New()
        ' Index dirc picks a step: 0 up, 1 right, 2 down, 3 left, since screen Y grows downward.
        VX = New Integer() {0, 1, 0, -1}
        VY = New Integer() {-1, 0, 1, 0}

        Handle = CharaModule.KaHnd()
        X = 320.0
        Y = 265.0

        dirc = modEasyDxlib.ERnd(3)

        tim = TURN

        Revise = 0

    End Sub

    Sub MoveEx()

        ' While trigger 0 is held, only push is set and the countdown pauses; the turn happens on
        ' the first call that reads 0 again, and it also restarts the countdown.
        If Stick().GetTrig(0) = 0 Then

            If push Then
                push = False
                dirc = dirc + 1

                If dirc > 3 Then
                    dirc = 0
                End If

                tim = TURN
            Else

                tim = tim - 1

                If tim <= 0 Then
                    dirc = dirc + 1

                    If dirc > 3 Then
                        dirc = 0
                    End If

                    tim = TURN
                End If
            End If
        Else
            push = True
        End If

        ' Each step is SPEED pixels; for example, dirc 1 gives Move(3, 0).
        Move(VX(dirc) * SPEED, VY(dirc) * SPEED)


    End Sub


End Class
