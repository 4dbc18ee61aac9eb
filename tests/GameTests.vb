''' <summary>
''' Starts the game as the program does: Form1 sets the title, a button sets WindowMode, then Main's
''' DxInit, ImageLoad and GameInit on the placeholder media.
''' </summary>
Public Class GameStart
    Public Sub New()
        Dim oForm As New Form1()
        oForm.Show()
        WindowMode = 1
        Call DxInit()
        Call ImageLoad()
        Call GameInit()
    End Sub
End Class

''' <summary>
''' One test a job of shared/JOBS.md that runs in-process, driving the calls that MainModule's states
''' make, then the rules that the jobs rest on.
''' </summary>
Public Class GameTests
    Implements IClassFixture(Of GameStart)

    Private Function GameWindow() As Form
        For Each oForm As Form In Application.OpenForms
            If oForm.Text = sTitle Then Return oForm
        Next
        Return Nothing
    End Function

    ' Holds or lets go of a key on the game window, as the keyboard does.
    Private Sub SetKey(ByVal pKey As Keys, ByVal pDown As Boolean)
        GetType(Control).GetMethod(If(pDown, "OnKeyDown", "OnKeyUp"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(GameWindow(), {New KeyEventArgs(pKey)})
    End Sub

    ' What the sound stand-in reports while pAction runs.
    Private Function Heard(ByVal pAction As Action) As String
        Dim oOut As New IO.StringWriter()
        Dim oOld As IO.TextWriter = Console.Out
        Console.SetOut(oOut)
        Try
            pAction()
        Finally
            Console.SetOut(oOld)
        End Try
        Return oOut.ToString()
    End Function

    Private Function SenkoCount() As Integer
        Dim vCnt As Integer = 0
        For vIdx As Integer = 0 To SenkoMax()
            If SenkoExists(vIdx) Then vCnt += 1
        Next
        Return vCnt
    End Function

    Private Function PerticleCount() As Integer
        Dim vCnt As Integer = 0
        For vIdx As Integer = 0 To PERTICLES_MAX
            If perticle_Exists(vIdx) Then vCnt += 1
        Next
        Return vCnt
    End Function

    ' One frame of the Ka's move: how far it went in x and y.
    Private Function KaStep() As Integer()
        Dim vX As Integer = KaX()
        Dim vY As Integer = KaY()
        Call MoveKa()
        Return {KaX() - vX, KaY() - vY}
    End Function

    <Fact>
    Public Sub StartupFormSetsTitle()
        sTitle = Nothing
        Using oForm As New Form1()
            oForm.Show()
            Assert.Equal("スタートアップ", oForm.Text)
            Assert.Equal(3, oForm.Controls.Count)
        End Using
        Assert.Equal("タイトル", sTitle)
    End Sub

    <Fact>
    Public Sub DxInitOpensWindowInChosenMode()
        For Each vMode As Integer In {0, 1}
            DxLibDLL.DX.DxLib_End()
            WindowMode = vMode
            Call DxInit()
            If vMode = 1 Then
                Assert.Equal(New Drawing.Size(640, 480), GameWindow().ClientSize)
            Else
                Assert.Equal(Screen.PrimaryScreen.Bounds, GameWindow().Bounds)
            End If
        Next
    End Sub

    <Fact>
    Public Sub TitleStartsRoundOnSpace()
        Func = FUNC_TITLE
        Call Title()
        Assert.Equal(FUNC_TITLE, Func)
        ' EStick2 reads single inputs of the same pad state: none is held yet.
        For Each vKey As Integer In {DxLibDLL.DX.PAD_INPUT_UP, DxLibDLL.DX.PAD_INPUT_DOWN, DxLibDLL.DX.PAD_INPUT_LEFT, DxLibDLL.DX.PAD_INPUT_RIGHT,
                                     DxLibDLL.DX.PAD_INPUT_1, DxLibDLL.DX.PAD_INPUT_2, DxLibDLL.DX.PAD_INPUT_3, DxLibDLL.DX.PAD_INPUT_10}
            Assert.Equal(0, EStick2(4097, vKey))
        Next
        SetKey(Keys.Space, True)
        Assert.Equal(1, EStick2(4097, DxLibDLL.DX.KEY_INPUT_SPACE))
        Call Title()
        SetKey(Keys.Space, False)
        Assert.Equal(FUNC_PLAYINIT, Func)
    End Sub

    <Fact>
    Public Sub PlayInitMakesRound()
        ' Senko left from an earlier round are cleared.
        Call CreateSenko()
        Call CreateSenko()
        Call CreateSenko()
        Dim vHeard As String = Heard(AddressOf PlayInit)
        Assert.True(KaExists() AndAlso KakiExists())
        Assert.Equal({320, 265}, {KaX(), KaY()})
        Assert.Equal(2, SenkoCount())
        Assert.Contains("bgm.mp3 (loop)", vHeard)
    End Sub

    <Fact>
    Public Sub EatingMovesKakiAndAddsSenkoEverySecondPoint()
        Call PlayInit()
        For vPoint As Integer = 1 To 2
            Dim oKaki As Kaki = KakiObj()
            KaObj().X = oKaki.X
            KaObj().Y = oKaki.Y
            Assert.Contains("eat.mp3", Heard(AddressOf HitCheckKtK))
            Assert.NotSame(oKaki, KakiObj())
            Assert.Equal(2 + vPoint \ 2, SenkoCount())
        Next
    End Sub

    <Fact>
    Public Sub CrashOnSenkoEndsInGameOverOnceBurstFades()
        Call perticle_Clear()
        Call PlayInit()
        KaObj().X = SenkoObj(1).X
        KaObj().Y = SenkoObj(1).Y
        Assert.Contains("bang.mp3", Heard(AddressOf HitCheckKtS))
        Assert.False(KaExists())
        Assert.Equal(100, PerticleCount())

        ' Game over waits for the last particle, at most 128 frames.
        Func = FUNC_MAIN
        Dim vFrames As Integer = 0
        Dim vHeard As String = Heard(
            Sub()
                Do
                    Assert.False(perticle_AllClear())
                    Call GameMain()
                    vFrames += 1
                Loop While Func = FUNC_MAIN And vFrames < 200
            End Sub)
        Assert.Equal(FUNC_GAMEOVER, Func)
        Assert.True(perticle_AllClear())
        Assert.InRange(vFrames, 2, 128)
        Assert.Contains("stop m\bgm.mp3", vHeard)
        Assert.Contains("over.mp3 (once)", vHeard)

        For vFrame As Integer = 1 To 179
            Call GameOver()
        Next
        Assert.Equal(FUNC_GAMEOVER, Func)
        Call GameOver()
        Assert.Equal(FUNC_TITLE, Func)
    End Sub

    <Fact>
    Public Sub LeavingFieldCrashesKa()
        ' A new Ka heads a random way: try until all four edges have been met.
        Dim vEdges As New HashSet(Of String)
        For vTry As Integer = 1 To 100
            Call perticle_Clear()
            Call CreateKa()
            Dim vStep() As Integer = KaStep()
            ' One step short of the edge it heads for: the next step ends on the edge, the one after past it.
            Dim oKa As Ka = KaObj()
            If vStep(0) > 0 Then oKa.X = 640 - oKa.Width - 3
            If vStep(0) < 0 Then oKa.X = 3
            If vStep(1) > 0 Then oKa.Y = 480 - oKa.Height - 3
            If vStep(1) < 0 Then oKa.Y = 50 + 3
            Call MoveKa()
            Assert.True(KaExists())
            Assert.Contains("bang.mp3", Heard(AddressOf MoveKa))
            Assert.False(KaExists())
            Assert.Equal(100, PerticleCount())
            vEdges.Add(String.Join(",", vStep))
        Next
        Assert.Equal(4, vEdges.Count)
    End Sub

    <Fact>
    Public Sub EscapeOrClosingWindowQuits()
        Assert.Equal(DFALSE, CheckQuit())
        SetKey(Keys.Escape, True)
        Dim vQuit As Integer = CheckQuit()
        SetKey(Keys.Escape, False)
        Assert.Equal(DTRUE, vQuit)

        GameWindow().Close()
        vQuit = CheckQuit()
        DxLibDLL.DX.DxLib_End()
        Call DxInit()
        Assert.Equal(DTRUE, vQuit)
    End Sub

    <Fact>
    Public Sub KaTurnsRightEveryTwentyFramesUnlessZHeld()
        Call PlayInit()
        Dim vFirst() As Integer = KaStep()
        For vFrame As Integer = 2 To 19
            Assert.Equal(vFirst, KaStep())
        Next
        Dim vTurned() As Integer = KaStep()
        Assert.Equal({-vFirst(1), vFirst(0)}, vTurned)

        ' Held Z keeps it straight past 20 frames; letting go turns it at once.
        Dim vHeld As New List(Of Integer())
        SetKey(Keys.Z, True)
        For vFrame As Integer = 1 To 25
            vHeld.Add(KaStep())
        Next
        SetKey(Keys.Z, False)
        Assert.All(vHeld, Sub(vStep) Assert.Equal(vTurned, vStep))
        Assert.Equal({-vTurned(1), vTurned(0)}, KaStep())
    End Sub

    <Fact>
    Public Sub IsHitNeedsOverlapNotTouch()
        Dim oKaki As New Kaki(100, 100)
        Assert.True(IsHit(oKaki, New Kaki(131, 131)))
        Assert.False(IsHit(oKaki, New Kaki(132, 100)))
        Assert.False(IsHit(oKaki, New Kaki(100, 68)))
    End Sub

    <Fact>
    Public Sub SenkoPoolStopsAtHundred()
        Call ClearSenko()
        For vIdx As Integer = 1 To 101
            Call CreateSenko()
        Next
        Assert.Equal(100, SenkoCount())
        Assert.Equal(-1, SenkoID())
        Call ClearSenko()
    End Sub

End Class
