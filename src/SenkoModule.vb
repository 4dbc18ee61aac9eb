''' <summary>
''' Holds up to 100 Senko sprites in a slot array where Nothing means free. CreateSenko fills the
''' lowest free slot at a random spot in the playfield. Other code reads the sprites by index
''' through SenkoObj, up to the inclusive bound from SenkoMax.
''' </summary>
Module SenkoModule

    Const SENKO_MAX = 99
    Dim oSenko(SENKO_MAX) As Senko


    Sub CreateSenko()
        Dim vId As Integer
        Dim vX As Integer
        Dim vY As Integer

        vId = SenkoID()

        If vId <> -1 Then
            ' X spans 0 to 608 and Y spans 50 to 448, which leaves a 32-pixel margin at the right
            ' and bottom edges of the 640×480 area.
            vX = ERnd(608)
            vY = SCREEN_Y + ERnd(SCREEN_H - 32)
            oSenko(vId) = New Senko(vX, vY)
        End If

    End Sub

    Sub EraseSenko(ByVal pId As Integer)
        oSenko(pId) = Nothing

    End Sub

    Sub ClearSenko()
        For idx As Integer = 0 To SENKO_MAX
            EraseSenko(idx)
        Next
    End Sub

    Sub DrawSenko()
        For idx As Integer = 0 To SENKO_MAX
            If SenkoExists(idx) Then oSenko(idx).Draw()
        Next

    End Sub

    Function SenkoExists(ByVal pId As Integer) As Boolean

        If oSenko(pId) IsNot Nothing Then
            SenkoExists = True
        Else
            SenkoExists = False
        End If
    End Function

    Function SenkoID() As Integer
        Dim vId As Integer = -1

        For idx As Integer = 0 To SENKO_MAX
            If SenkoExists(idx) = False Then
                vId = idx
                Exit For

            End If
        Next
        SenkoID = vId
    End Function

    Function SenkoObj(ByVal pId As Integer) As Senko
        If SenkoExists(pId) = False Then
            SenkoObj = Nothing
        Else
            SenkoObj = oSenko(pId)
        End If
    End Function

    ''' <summary>
    ''' Returns the highest slot index, so callers loop from 0 To SenkoMax() inclusive.
    ''' </summary>
    Function SenkoMax() As Integer

        SenkoMax = SENKO_MAX
    End Function

End Module
