''' <summary>
''' Shared globals and constants for the window, the current game state, the playfield edges, DxLib
''' integer flags and sound slots.
''' </summary>
Module ValiableAndConstModule
    Public WindowMode As Integer
    Public sTitle As String
    Public Func As Integer

    Public Const SCREEN_X = 0
    ''' <summary>
    ''' The playfield starts 50 pixels down, below the score line. SCREEN_W is the right edge, and
    ''' SCREEN_H is the height, 480 - 50.
    ''' </summary>
    Public Const SCREEN_Y = 50
    Public Const SCREEN_W = 640
    Public Const SCREEN_H = 430
    Public Const DTRUE = 1
    Public Const DFALSE = 0
    Public Const FUNC_INIT = 0
    Public Const FUNC_TITLE = 100
    Public Const FUNC_PLAYINIT = 200
    Public Const FUNC_MAIN = 300
    Public Const FUNC_CLEAR = 400
    Public Const FUNC_GAMEOVER = 500
    Public Const FUNC_QUIT = 600
    Public Const BGM_MAIN = 0
    Public Const BGM_GAMEOVER = 1
    Public Const SE_EAT = 0
    Public Const SE_CRASH = 1

End Module
