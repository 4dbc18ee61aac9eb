''' <summary>
''' Loads the three character images into module-level handles that the Ka and Kaki constructors
''' read through KaHnd and KakiHnd, so each Load call must run before the matching object is built,
''' or the handle read is still 0.
''' </summary>
Module CharaModule

    Dim hndKa As Integer
    Dim hndKaki As Integer
    Dim hndSenko As Integer

    Sub LoadKa()
        hndKa = modEasyDxlib.ELoad("m\kakaka-ka.bmp")
    End Sub

    Sub LoadKaki()
        hndKaki = modEasyDxlib.ELoad("m\kakaka-kaki.bmp")
    End Sub

    Sub LoadSenko()
        hndSenko = modEasyDxlib.ELoad("m\kakaka-senko.png")
    End Sub

    Function KaHnd() As Integer
        Return hndKa
    End Function

    Function KakiHnd() As Integer
        Return hndKaki
    End Function

    Function SenkoHnd() As Integer
        Return hndSenko
    End Function

End Module
