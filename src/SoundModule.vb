' Loads the music and sound effects once, then plays or stops them by the BGM_ and SE_ indexes.
Imports DxLibDLL

Module SoundModule
    Dim hndBGM(2) As Integer
    Dim hndSE(2) As Integer

    Public Sub LoadBGM()
        hndBGM(BGM_MAIN) = EMLoad("m\bgm.mp3")
        hndBGM(BGM_GAMEOVER) = EMLoad("m\over.mp3")
    End Sub

    Public Sub LoadSE()
        hndSE(SE_EAT) = EMLoad("m\eat.mp3")
        hndSE(SE_CRASH) = EMLoad("m\bang.mp3")
    End Sub

    Public Sub PlayBGMLoop(ByVal pId As Integer)
        EMPlay(hndBGM(pId), DX.DX_PLAYTYPE_LOOP)
    End Sub

    ''' <summary>
    ''' Plays once in the background without holding up the frame. PlayBGMLoop, by contrast, repeats
    ''' until StopBGM is called.
    ''' </summary>
    Public Sub PlayBGMOne(ByVal pId As Integer)
        EMPlay(hndBGM(pId), DX.DX_PLAYTYPE_BACK)
    End Sub

    Public Sub StopBGM(ByVal pId As Integer)
        EMStop(hndBGM(pId))
    End Sub

    Public Sub PlaySE(ByVal pId As Integer)
        EMPlay(hndSE(pId), DX.DX_PLAYTYPE_BACK)

    End Sub
End Module
