''' <summary>
''' Owns the single Ka, with Nothing meaning there is none. MoveKa steps it and then removes it,
''' with a crash sound and a particle burst, once it leaves the area SCREEN_X..SCREEN_W by
''' SCREEN_Y..480; when it is absent, the accessors return -1 for position and size.
''' </summary>
Module KaModule

    Dim oKa As Ka

    Sub CreateKa()

        ' Replaces any existing Ka.
        oKa = New Ka
    End Sub

    Sub EraseKa()
        oKa = Nothing
    End Sub

    Sub DrawKa()

        If KaExists() Then
            oKa.Draw()
        End If

    End Sub

    Sub MoveKa()

        Dim cx As Integer
        Dim cy As Integer

        If KaExists() Then

            oKa.MoveEx()

            ' The whole sprite must stay inside, so the Ka is removed as soon as any one edge
            ' crosses its bound.
            If _
            oKa.X < SCREEN_X Or
            oKa.X + oKa.Width > SCREEN_W Or
            oKa.Y < SCREEN_Y Or
            oKa.Y + oKa.Height > 480 Then

                ' The centre is read before EraseKa, because these accessors return -1 once the Ka
                ' is gone.
                cx = KaX() + KaW() / 2
                cy = KaY() + KaH() / 2

                Call SoundModule.PlaySE(SE_CRASH)

                Call perticle_PerticlesCreate(cx, cy, 100)

                Call EraseKa()

            End If
        End If

    End Sub

    Function KaExists() As Boolean

        If oKa IsNot Nothing Then
            Return True
        Else
            Return False
        End If


    End Function

    Function KaObj() As Ka
        Return oKa
    End Function

    Function KaX() As Integer
        If KaExists() Then
            Return oKa.X
        Else
            Return -1
        End If
    End Function

    Function KaY() As Integer
        If KaExists() Then
            Return oKa.Y
        Else
            Return -1
        End If
    End Function

    Function KaW() As Integer
        If KaExists() Then
            Return oKa.Width
        Else
            Return -1
        End If
    End Function

    Function KaH() As Integer
        If KaExists() Then
            Return oKa.Height
        Else
            Return -1
        End If
    End Function

End Module
