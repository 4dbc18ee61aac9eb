''' <summary>
''' Runs the game as a frame loop steered by the shared Func state. Each pass clears the back
''' buffer, runs the handler for the current state, then flips the buffer to the screen. Handlers
''' change Func themselves, so play moves from title to play setup, play, game over and back to
''' title. ImageLoad and GameInit run once per program start, so the high score lasts between rounds
''' while PlayInit resets only the round's score.
''' </summary>
Module MainModule
    ''' <summary>
    ''' Frames left on the game-over screen. It is set to 180 when play ends, and GameOver lowers it
    ''' by one per frame.
    ''' </summary>
    Private vOverTimer As Integer

    Public Sub Main()
        Form1.Hide()
        Call DxInit()
        Func = FUNC_INIT

        Do
            ' Drawing goes to the back buffer, so it must be cleared before the handlers draw and
            ' flipped after them.
            DxLibDLL.DX.ClearDrawScreen()

            Select Case Func
                Case FUNC_INIT
                    Call ImageLoad()
                    Call GameInit()
                    Func = FUNC_TITLE
                Case FUNC_TITLE
                    Call Title()
                Case FUNC_PLAYINIT
                    Call PlayInit()
                    Func = FUNC_MAIN
                Case FUNC_MAIN
                    Call GameMain()
                Case FUNC_CLEAR
                    Call Clear()
                    Func = FUNC_TITLE
                Case FUNC_GAMEOVER
                    Call GameOver()
                Case FUNC_QUIT
                    Exit Do
            End Select

            DxLibDLL.DX.ScreenFlip()
        Loop While CheckQuit() <> DTRUE

        DxLibDLL.DX.DxLib_End()
        End
    End Sub

    Public Sub DxInit()
        ' Window mode has to be set before DxLib_Init, because the library reads it during
        ' start-up.
        DxLibDLL.DX.ChangeWindowMode(WindowMode)
        DxLibDLL.DX.DxLib_Init()
        DxLibDLL.DX.SetWindowText(sTitle)
        DxLibDLL.DX.SetDrawScreen(DxLibDLL.DX.DX_SCREEN_BACK)
    End Sub

    Public Sub ImageLoad()
        Call LoadTitle()
        Call LoadGameOver()
        Call LoadKa()
        Call LoadKaki()
        Call LoadSenko()
        Call LoadBGM()
        Call LoadSE()

    End Sub

    Public Sub GameInit()
        Call resetHisc()

    End Sub

    Public Sub Title()
        Call EDraw(SCREEN_X, SCREEN_Y, TitleHnd(), DFALSE)
        Call ScoreModule.DrawScore()

        If (EStick1(DxLibDLL.DX.DX_INPUT_KEY_PAD1) And DxLibDLL.DX.PAD_INPUT_10) <> 0 Then
            Func = FUNC_PLAYINIT
        End If

    End Sub

    Public Sub PlayInit()
        Call CreateKa()
        Call CreateKaki()
        Call ClearSenko()

        For vIdx As Integer = 1 To 2
            Call CreateSenko()
        Next

        Call resetScore()
        Call PlayBGMLoop(BGM_MAIN)
    End Sub

    Public Sub GameMain()
        Call DrawBack()
        Call DrawScore()
        Call MoveKa()
        Call DrawKa()
        Call DrawKaki()
        Call DrawSenko()
        Call HitCheckKtK()
        Call HitCheckKtS()
        Call perticle_Main()

        ' Game over waits until KaExists reports False and every particle slot is empty, so the
        ' last burst finishes on screen.
        If KaExists() = False AndAlso perticle_AllClear() Then
            Call StopBGM(BGM_MAIN)
            Call PlayBGMOne(BGM_GAMEOVER)
            Func = FUNC_GAMEOVER
            vOverTimer = 180
        End If
    End Sub

    Public Sub Clear()
    End Sub

    Public Sub GameOver()
        Call EDraw(SCREEN_X, SCREEN_Y, GameOverHnd(), DFALSE)
        Call DrawScore()
        vOverTimer -= 1

        If vOverTimer <= 0 Then
            Func = FUNC_TITLE
        End If
    End Sub

    Public Function CheckQuit() As Integer
        ' Or evaluates both sides, so ProcessMessage still runs each frame while Escape is held.
        ' It returns -1 once the window is closed.
        If DxLibDLL.DX.ProcessMessage() = -1 Or DxLibDLL.DX.CheckHitKey(DxLibDLL.DX.KEY_INPUT_ESCAPE) = DTRUE Then
            CheckQuit = DTRUE
        Else
            CheckQuit = DFALSE
        End If
    End Function

End Module
