' An image sprite that holds a position and the image size. Move shifts it by a velocity, then
' either clamps it to the playfield or marks it as out, depending on Revise.
Imports DxLibDLL
Public Class Sprite
    Private fHandle As Integer
    Private fX As Double
    Private fY As Double
    Private fW As Double
    Private fH As Double

    ''' <summary>
    ''' When fHosei is 1, moves are clamped into the playfield. Any other value lets the sprite
    ''' leave and sets fOut to 1, and nothing in this class clears it again.
    ''' </summary>
    Private fHosei As Integer
    Private fOut As Integer

    Public Sub Draw()
        DX.DrawGraph(fX, fY, fHandle, DTRUE)
    End Sub

    Public Sub Move(ByVal pVX As Double, ByVal pVY As Double)

        fX += pVX
        fY += pVY
        ' The playfield runs from x 0 to 640 and y 50 to 480. With clamping on, a 32-wide sprite
        ' moved to x 620 is put back at 608.
        If fX < SCREEN_X Then
            If fHosei = 1 Then
                fX = SCREEN_X
            Else
                fOut = 1
            End If
        End If
        If fX + fW > SCREEN_W Then
            If fHosei = 1 Then
                fX = SCREEN_W - fW
            Else
                fOut = 1
            End If
        End If
        If fY < SCREEN_Y Then
            If fHosei = 1 Then
                fY = SCREEN_Y
            Else
                fOut = 1
            End If
        End If
        If fY + fH > 480 Then
            If fHosei = 1 Then
                fY = 480 - fH
            Else
                fOut = 1
            End If
        End If

    End Sub

    Public Property Handle
        Get
            Handle = fHandle
        End Get
        Set(value)
            fHandle = value

            ' Width and height come from the image, so Handle must be set before Move for the edge
            ' checks to use the right size.
            DX.GetGraphSize(fHandle, fW, fH)
        End Set
    End Property

    Public Property X
        Get
            X = fX
        End Get
        Set(value)
            fX = value
        End Set
    End Property

    Public Property Y
        Get
            Y = fY
        End Get
        Set(value)
            fY = value
        End Set
    End Property

    Public ReadOnly Property Width
        Get
            Width = fW
        End Get
    End Property

    Public ReadOnly Property Height
        Get
            Height = fH
        End Get
    End Property

    Public Property Revise
        Get
            Revise = fHosei
        End Get
        Set(value)
            fHosei = value
        End Set
    End Property

    Public ReadOnly Property Out
        Get
            Out = fOut
        End Get

    End Property

End Class
