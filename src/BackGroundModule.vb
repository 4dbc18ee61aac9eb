''' <summary>
''' Loads the title and game-over images into stored handles that TitleHnd and GameOverHnd hand out,
''' and DrawBack fills the play area from SCREEN_X, SCREEN_Y to SCREEN_W, 480 in cyan.
''' </summary>
Module BackGroundModule
    Dim hndTitle As Integer
    Dim hndOver As Integer

    Sub LoadTitle()
        hndTitle = modEasyDxlib.ELoad("m\kakaka-title.bmp")
    End Sub

    Sub LoadGameOver()
        hndOver = modEasyDxlib.ELoad("m\kakaka-over.bmp")
    End Sub

    Sub DrawBack()
        DxLibDLL.DX.DrawBox(SCREEN_X, SCREEN_Y, SCREEN_W, 480, DxLibDLL.DX.GetColor(0, 255, 255), DTRUE)

    End Sub

    Function TitleHnd() As Integer
        Return hndTitle
    End Function

    Function GameOverHnd() As Integer
        Return hndOver
    End Function

End Module
