''' <summary>
''' A single spark that starts with a random sideways speed and an upward kick, drifts and fades on
''' each Move, and sets BeErase for its owner to remove it.
''' </summary>
Public Class Perticle
    Private fX As Integer
    Private fY As Integer
    Private fVX As Integer
    Private fVY As Integer
    Private fG As Integer
    Private fBright As Integer
    Private fErase As Boolean

    Sub New(ByVal pX As Integer, ByVal pY As Integer)

        ' Positions and speeds are kept in hundredths of a pixel. For example, pX 320 is stored as
        ' 32000, and fVX near ±500 moves about 5 pixels per frame.
        fX = pX * 100
        fY = pY * 100
        fVX = ERnd(1000) - 500
        fVY = -ERnd(50)
        fG = ERnd(10)
        fBright = 255
        fErase = False
    End Sub

    Sub Move()
        fX += fVX
        fY += fVY

        If fX / 100 < SCREEN_X Or fX / 100 + 5 > SCREEN_W Then
            fErase = True
        End If

        If fY / 100 < SCREEN_Y Or fY / 100 + 5 > 480 Then
            fErase = True
        End If

        ' Subtracting fG makes fVY more negative, so the upward speed grows each frame. Brightness
        ' falls by 2 per frame, so it reaches -1 on the 128th frame and the spark is erased.
        fVY -= fG
        fBright -= 2

        If fBright <= 0 Then
            fErase = True
        End If
    End Sub

    Sub Draw()
        Dim vX As Integer = fX / 100
        Dim vY As Integer = fY / 100
        Dim vColor As UInteger = DxLibDLL.DX.GetColor(fBright, fBright, fBright)

        DxLibDLL.DX.DrawBox(vX, vY, vX + 5, vY + 5, vColor, DTRUE)

    End Sub

    Public ReadOnly Property BeErase As Boolean
        Get
            BeErase = fErase
        End Get
    End Property

End Class
