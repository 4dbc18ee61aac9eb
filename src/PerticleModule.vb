' Keeps a fixed pool of Perticle objects in an array where Nothing marks a free slot. A new spark
' takes the lowest free slot. perticle_Main moves and then draws every live spark once per frame,
' and it empties the slot of any spark that asks to be erased.
Imports DxLibDLL
Module PerticleModule
    Public Const PERTICLES_MAX = 10000
    Dim oPerticle(PERTICLES_MAX) As Perticle

    ''' <summary>
    ''' Emits pCnt sparks at one pixel position. A count of zero or less adds none, and sparks
    ''' beyond the free slots are dropped.
    ''' </summary>
    Public Sub perticle_PerticlesCreate(ByVal pX As Integer, ByVal pY As Integer, ByVal pCnt As Integer)
        For vIdx As Integer = 1 To pCnt
            perticle_Create(pX, pY)
        Next
    End Sub


    Sub perticle_Create(ByVal pX As Integer, ByVal pY As Integer)
        Dim vID As Integer

        vID = perticle_GetID()

        ' -1 means the pool is full, so the spark is skipped without error.
        If vID <> -1 Then
            oPerticle(vID) = New Perticle(pX, pY)
        End If
    End Sub

    Sub perticle_Main()
        perticle_Move()
        perticle_Draw()
    End Sub

    Sub perticle_Move()
        For vID As Integer = 0 To PERTICLES_MAX - 1
            If perticle_Exists(vID) Then
                oPerticle(vID).Move()


                ' The spark is removed right after its move, so one that leaves the screen or
                ' fades out is not drawn that frame, because perticle_Draw runs after
                ' perticle_Move.
                If oPerticle(vID).BeErase Then
                    perticle_Erase(vID)
                End If

            End If

        Next
    End Sub

    Sub perticle_Draw()
        For vID As Integer = 0 To PERTICLES_MAX - 1
            If perticle_Exists(vID) Then
                oPerticle(vID).Draw()
            End If
        Next
    End Sub


    Sub perticle_Erase(ByVal pid As Integer)
        oPerticle(pid) = Nothing
    End Sub

    Public Sub perticle_Clear()
        For idx As Integer = 0 To PERTICLES_MAX - 1
            perticle_Erase(idx)
        Next
    End Sub

    ''' <summary>
    ''' Linear scan that returns the lowest empty slot, or -1 when every slot is taken.
    ''' </summary>
    Function perticle_GetID() As Integer
        Dim vId As Integer = -1

        For idx As Integer = 0 To PERTICLES_MAX - 1
            If perticle_Exists(idx) = False Then
                vId = idx
                Exit For
            End If
        Next

        perticle_GetID = vId
    End Function

    Function perticle_Exists(ByVal pid As Integer) As Boolean
        If oPerticle(pid) IsNot Nothing Then
            perticle_Exists = True
        Else
            perticle_Exists = False
        End If

    End Function

    ''' <summary>
    ''' True only when no slot holds a spark. GameMain waits for this before it switches to game
    ''' over.
    ''' </summary>
    Public Function perticle_AllClear() As Boolean

        Dim vFound As Boolean = False
        For i As Integer = 0 To PERTICLES_MAX
            If perticle_Exists(i) Then vFound = True
        Next

        If vFound = False Then
            Return True
        Else
            Return False
        End If


    End Function
End Module
