''' <summary>
''' A sprite that shows the Senko image at a given position.
''' </summary>
Public Class Senko
    Inherits Sprite

    Sub New(ByVal pX As Integer, ByVal pY As Integer)
        Handle = SenkoHnd()
        X = pX
        Y = pY
    End Sub

End Class
