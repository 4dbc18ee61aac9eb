''' <summary>
''' A stationary sprite drawn with the Kaki image at the given position.
''' </summary>
Public Class Kaki

    Inherits Sprite

    Public Sub New(ByVal pX As Integer, ByVal pY As Integer)

        Handle = CharaModule.KakiHnd()

        X = pX
        Y = pY

    End Sub


End Class
