' Thin wrappers that pass DxLib's own return values through unchanged under shorter names, for
' window setup, drawing, input, sound and random numbers. EStick2 is the only one with logic: it
' turns a key or pad constant into 1 or 0 from a single joypad read.
Imports DxLibDLL

Module modEasyDxlib

    Public Function ESetTitle(ByVal inTitle As String) As Integer
        ESetTitle = DX.SetMainWindowText(inTitle)
    End Function

    Public Function ESetMode(ByVal inMode As Integer) As Integer
        ESetMode = DX.ChangeWindowMode(inMode)

    End Function

    Public Function EInit() As Integer
        EInit = DX.DxLib_Init()

    End Function

    Public Function EEnd() As Integer
        EEnd = DX.DxLib_End()

    End Function

    ''' <summary>
    ''' Returns -1 once the window is closed or an error occurs, and it needs to be called every
    ''' frame.
    ''' </summary>
    Public Function EProcMsg() As Integer
        EProcMsg = DX.ProcessMessage()

    End Function

    ''' <summary>
    ''' Returns an image handle, or -1 when loading fails.
    ''' </summary>
    Public Function ELoad(ByVal inFile As String) As Integer
        ELoad = DX.LoadGraph(inFile)

    End Function

    Public Function EClear() As Integer
        EClear = DX.ClearDrawScreen()

    End Function

    ''' <summary>
    ''' inTrans is a DxLib flag: DTRUE draws with the image's transparent colour, and DFALSE draws
    ''' it fully opaque.
    ''' </summary>
    Public Function EDraw(ByVal inX As Integer, ByVal inY As Integer, ByVal inHnd As Integer, ByVal inTrans As Integer) As Integer
        EDraw = DX.DrawGraph(inX, inY, inHnd, inTrans)

    End Function

    Public Function EDrawEx(ByVal inX1 As Integer, ByVal inY1 As Integer, ByVal inX2 As Integer, ByVal inY2 As Integer, ByVal inHnd As Integer, ByVal inTrans As Integer) As Integer
        EDrawEx = DX.DrawExtendGraph(inX1, inY1, inX2, inY2, inHnd, inTrans)

    End Function

    Public Function EDrawRo(ByVal inX As Integer, ByVal inY As Integer, ByVal inExtRate As Double, ByVal inAngle As Double, ByVal inHnd As Integer, ByVal inTrans As Integer, ByVal inTurnFlag As Integer) As Integer
        EDrawRo = DX.DrawRotaGraph(inX, inY, inExtRate, inAngle, inHnd, inTrans, inTurnFlag)

    End Function

    Public Function EDrawRe(ByVal inX As Integer, ByVal inY As Integer, ByVal inStartX As Integer, ByVal inStartY As Integer, ByVal inW As Integer, ByVal inH As Integer, ByVal inHnd As Integer, ByVal inTrans As Integer, ByVal inTurnFlag As Integer) As Integer
        EDrawRe = DX.DrawRectGraph(inX, inY, inStartX, inStartY, inW, inH, inHnd, inTrans, inTurnFlag)

    End Function

    Public Function EFlip() As Integer
        EFlip = DX.ScreenFlip()

    End Function

    Public Function EInKey(ByVal inKey As Integer) As Integer
        EInKey = DX.CheckHitKey(inKey)

    End Function

    ''' <summary>
    ''' Returns a bit mask of the pressed buttons for the given input type. Title, for example,
    ''' tests the PAD_INPUT_10 bit of the keyboard-plus-pad-1 state.
    ''' </summary>
    Public Function EStick1(ByVal inType As Integer) As Integer
        EStick1 = DX.GetJoypadInputState(inType)

    End Function

    ''' <summary>
    ''' Reads the input state once and answers 1 or 0 for a single direction or button.
    ''' </summary>
    Public Function EStick2(ByVal inType As Integer, ByVal inKey As Integer) As Integer
        Dim vJstic As Integer

        vJstic = EStick1(inType)

        ' Each arm lists a pad constant with a keyboard partner, but only the pad bit is tested.
        ' When inType includes the keyboard, as DX_INPUT_KEY_PAD1 does, those keys show up in the
        ' same bits, so KEY_INPUT_Z and PAD_INPUT_1 give the same answer.
        Select Case inKey
            Case DX.PAD_INPUT_UP, DX.KEY_INPUT_UP
                If (vJstic And DX.PAD_INPUT_UP) = 0 Then
                    EStick2 = 0
                Else
                    EStick2 = 1
                End If
            Case DX.PAD_INPUT_DOWN, DX.KEY_INPUT_DOWN
                If (vJstic And DX.PAD_INPUT_DOWN) = 0 Then
                    EStick2 = 0
                Else
                    EStick2 = 1
                End If
            Case DX.PAD_INPUT_LEFT, DX.KEY_INPUT_LEFT
                If (vJstic And DX.PAD_INPUT_LEFT) = 0 Then
                    EStick2 = 0
                Else
                    EStick2 = 1
                End If
            Case DX.PAD_INPUT_RIGHT, DX.KEY_INPUT_RIGHT
                If (vJstic And DX.PAD_INPUT_RIGHT) = 0 Then
                    EStick2 = 0
                Else
                    EStick2 = 1
                End If
            Case DX.PAD_INPUT_1, DX.KEY_INPUT_Z
                If (vJstic And DX.PAD_INPUT_1) = 0 Then
                    EStick2 = 0
                Else
                    EStick2 = 1
                End If
            Case DX.PAD_INPUT_2, DX.KEY_INPUT_X
                If (vJstic And DX.PAD_INPUT_2) = 0 Then
                    EStick2 = 0
                Else
                    EStick2 = 1
                End If
            Case DX.PAD_INPUT_3, DX.KEY_INPUT_C
                If (vJstic And DX.PAD_INPUT_3) = 0 Then
                    EStick2 = 0
                Else
                    EStick2 = 1
                End If
            Case DX.PAD_INPUT_10, DX.KEY_INPUT_SPACE
                If (vJstic And DX.PAD_INPUT_10) = 0 Then
                    EStick2 = 0
                Else
                    EStick2 = 1
                End If
            ' Any other constant gives 0 instead of a raw key state.
            Case Else
                EStick2 = 0
        End Select
    End Function

    ''' <summary>
    ''' Pauses for inTime milliseconds.
    ''' </summary>
    Public Function EWait(ByVal inTime As Integer) As Integer
        EWait = DX.WaitTimer(inTime)

    End Function

    ''' <summary>
    ''' Callers also pass numbers, such as the score, which are turned into text as they are passed
    ''' in.
    ''' </summary>
    Public Function EWrite(ByVal inX As Integer, ByVal inY As Integer, ByVal inText As String, ByVal inColor As Long) As Integer
        EWrite = DX.DrawString(inX, inY, inText, inColor)

    End Function

    ''' <summary>
    ''' Returns a sound handle, or -1 when loading fails.
    ''' </summary>
    Public Function EMLoad(ByVal inFile As String) As Integer
        EMLoad = DX.LoadSoundMem(inFile)

    End Function

    ''' <summary>
    ''' inPlayType is DX_PLAYTYPE_LOOP to repeat the sound or DX_PLAYTYPE_BACK to play it once
    ''' without waiting.
    ''' </summary>
    Public Function EMPlay(ByVal inHnd As Integer, ByVal inPlayType As Integer) As Integer
        EMPlay = DX.PlaySoundMem(inHnd, inPlayType)

    End Function

    Public Function EMStop(ByVal inHnd As Integer) As Integer
        EMStop = DX.StopSoundMem(inHnd)

    End Function

    ''' <summary>
    ''' Returns a random integer from 0 up to inMax inclusive, as in ERnd(608) for a Senko's x
    ''' position.
    ''' </summary>
    Public Function ERnd(ByVal inMax As Integer) As Integer
        ERnd = DX.GetRand(inMax)

    End Function

    ''' <summary>
    ''' Converts degrees to radians, so 90 gives 2π/360 × 90 ≈ 1.5708.
    ''' </summary>
    Public Function Radian(ByVal inAngle As Integer) As Double
        Radian = 2.0 * Math.PI / 360.0 * inAngle

    End Function

End Module
