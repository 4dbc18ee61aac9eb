''' <summary>
''' Owns the single Kaki, which HitCheckKtK erases and recreates at a random spot.
''' </summary>
Module KakiModule

    Dim oKaki As Kaki

    Sub CreateKaki()

        Dim sx, sy As Integer

        ' Both random ranges are shortened by 32, so the start point stays that far short of the
        ' right and bottom bounds.
        sx = ERnd(SCREEN_W - 32)
        sy = SCREEN_Y + ERnd(480 - SCREEN_Y - 32)

        oKaki = New Kaki(sx, sy)

    End Sub

    Sub DrawKaki()

        ' A Kaki must exist before this call, because there is no existence check here.
        oKaki.Draw()

    End Sub

    Sub EraseKaki()

        oKaki = Nothing

    End Sub

    Function KakiExists() As Boolean

        If oKaki IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

    Function KakiObj() As Kaki

        Return oKaki

    End Function

End Module
