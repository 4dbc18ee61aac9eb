''' <summary>
''' Collision checks between sprites: IsHit tests two rectangles, HitCheckKtK handles the Ka
''' touching the Kaki, and HitCheckKtS handles the Ka touching any Senko. Each check first confirms
''' that the objects exist, because the holder modules return Nothing once an object is erased.
''' </summary>
Module HitCheckModule

    ''' <summary>
    '''当たり判定用関数
    ''' </summary>
    ''' <param name="pObj1">判定するオブジェクト</param>
    ''' <param name="pObj2">判定されるオブジェクト</param>
    ''' <returns>真偽値</returns>
    Function IsHit(pObj1 As Sprite, pObj2 As Sprite) As Boolean

        Dim x1, x2 As Integer
        Dim y1, y2 As Integer
        Dim w1, w2, h1, h2 As Integer
        Dim mx As Integer
        Dim my As Integer
        Dim mw, mh As Integer

        x1 = pObj1.X
        y1 = pObj1.Y
        w1 = pObj1.Width
        h1 = pObj1.Height

        x2 = pObj2.X
        y2 = pObj2.Y
        w2 = pObj2.Width
        h2 = pObj2.Height

        ' Two boxes overlap on an axis when the gap between their positions is under half the sum
        ' of their sizes; for example, widths 32 and 32 at X 100 and 120 give mx 20 < mw 32, which
        ' is an overlap on X.
        mx = Math.Abs(x1 - x2)
        my = Math.Abs(y1 - y2)
        ' The division yields a Double that is rounded back to Integer, so widths 31 and 32 give
        ' 31.5, stored as 32.
        mw = (w1 + w2) / 2
        mh = (h1 + h2) / 2

        ' A hit needs overlap on both axes at once.
        If mx < mw And my < mh Then
            Return True
        Else
            Return False
        End If

    End Function

    Sub HitCheckKtK()

        If KaModule.KaExists() Then
            If KakiModule.KakiExists() Then
                If IsHit(KaModule.KaObj(), KakiModule.KakiObj()) Then
                    Call SoundModule.PlaySE(SE_EAT)
                    Call ScoreModule.GainScore()
                    ' Erasing and then creating moves the Kaki to a fresh random spot after each
                    ' catch.
                    Call KakiModule.EraseKaki()
                    Call KakiModule.CreateKaki()
                End If
            End If
        End If

    End Sub

    Sub HitCheckKtS()

        Dim i As Integer
        Dim cx As Integer
        Dim cy As Integer

        If KaModule.KaExists() Then
            ' The bound is inclusive, so index SenkoMax() itself is checked too.
            For i = 0 To SenkoModule.SenkoMax()
                If SenkoModule.SenkoExists(i) Then
                    If IsHit(KaModule.KaObj(), SenkoModule.SenkoObj(i)) Then
                        ' The centre is taken before EraseKa, because KaX, KaW and the others
                        ' return -1 once the Ka is gone.
                        cx = KaModule.KaX + KaModule.KaW / 2
                        cy = KaModule.KaY + KaModule.KaH / 2

                        Call SoundModule.PlaySE(SE_CRASH)

                        Call perticle_PerticlesCreate(cx, cy, 100)

                        Call KaModule.EraseKa()

                        ' Leaving after the first hit is required: the Ka is now Nothing, and the
                        ' next pass would hand IsHit a null KaObj().
                        Exit For
                    End If
                End If
            Next i
        End If

    End Sub

End Module
