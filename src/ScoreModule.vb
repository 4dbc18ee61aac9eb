' Keeps the current and best score and draws both on the top line above the playfield.
Imports DxLibDLL

Module ScoreModule
    Dim score As Integer
    Dim hisc As Integer

    Sub resetScore()
        score = 0
    End Sub

    Sub resetHisc()
        hisc = 10
    End Sub

    Sub GainScore()
        score += 1
        ' Every second point spawns another Senko, at 2, 4, 6 and so on. The best score follows
        ' the current one as soon as it is passed.
        If score Mod 2 = 0 Then
            Call CreateSenko()
        End If
        If score > hisc Then hisc = score
    End Sub

    Sub DrawScore()
        Dim cRed As Long = DX.GetColor(255, 0, 0)
        Dim cWhit As Long = DX.GetColor(255, 255, 255)

        Call EWrite(0, 10, "SC:", cRed)
        Call EWrite(48, 10, score, cWhit)
        Call EWrite(320, 10, "HI:", cRed)
        Call EWrite(368, 10, hisc, cWhit)

    End Sub
End Module
