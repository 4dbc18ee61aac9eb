' Stand-in for DxLib (DxLibDotNet.dll over the Windows-only DxLib.dll), which can't run here and no
' registry serves. Only the members that Kakaka calls: a Windows Forms window with a 640x480 back
' buffer drawn with System.Drawing, the keyboard of that window, and sounds reported on standard
' output instead of played, since there is no audio device.

Public NotInheritable Class DX

    Public Const DX_SCREEN_BACK As Integer = -2
    Public Const DX_INPUT_KEY_PAD1 As Integer = &H1001
    Public Const DX_PLAYTYPE_BACK As Integer = 1
    Public Const DX_PLAYTYPE_LOOP As Integer = 3

    Public Const PAD_INPUT_DOWN As Integer = 1
    Public Const PAD_INPUT_LEFT As Integer = 2
    Public Const PAD_INPUT_RIGHT As Integer = 4
    Public Const PAD_INPUT_UP As Integer = 8
    Public Const PAD_INPUT_1 As Integer = &H10
    Public Const PAD_INPUT_2 As Integer = &H20
    Public Const PAD_INPUT_3 As Integer = &H40
    Public Const PAD_INPUT_4 As Integer = &H80
    Public Const PAD_INPUT_5 As Integer = &H100
    Public Const PAD_INPUT_6 As Integer = &H200
    Public Const PAD_INPUT_7 As Integer = &H400
    Public Const PAD_INPUT_8 As Integer = &H800
    Public Const PAD_INPUT_10 As Integer = &H2000

    Public Const KEY_INPUT_ESCAPE As Integer = 1
    Public Const KEY_INPUT_Z As Integer = 44
    Public Const KEY_INPUT_X As Integer = 45
    Public Const KEY_INPUT_C As Integer = 46
    Public Const KEY_INPUT_SPACE As Integer = 57
    Public Const KEY_INPUT_UP As Integer = 200
    Public Const KEY_INPUT_LEFT As Integer = 203
    Public Const KEY_INPUT_RIGHT As Integer = 205
    Public Const KEY_INPUT_DOWN As Integer = 208

    Private Const SCREEN_W As Integer = 640
    Private Const SCREEN_H As Integer = 480

    ''' <summary>
    ''' Starts windowed unless ChangeWindowMode(0) is called first, unlike DxLib, which starts full
    ''' screen unless ChangeWindowMode(TRUE) is called before DxLib_Init.
    ''' </summary>
    Private Shared fWindowMode As Integer = 1
    Private Shared fTitle As String = ""
    Private Shared fWindow As GameWindow
    Private Shared fBack As Bitmap
    Private Shared fDraw As Graphics
    ''' <summary>
    ''' All text is drawn in this 14-pixel sans-serif font, while DxLib's default font is size 16,
    ''' so text widths and positions differ from the real library.
    ''' </summary>
    Private Shared fFont As New Font(FontFamily.GenericSansSerif, 14, GraphicsUnit.Pixel)
    Private Shared fClock As Stopwatch = Stopwatch.StartNew()
    Private Shared fRand As New Random()
    ' Each graphic keeps a second copy with black made transparent, for the trans flag.
    Private Shared fGraphs As New Dictionary(Of Integer, Bitmap())
    Private Shared fSounds As New Dictionary(Of Integer, String)
    Private Shared fNextHnd As Integer = 1
    Private Shared fHeld As New HashSet(Of Keys)

    ' DxLib's key codes and default pad bits for the keyboard.
    Private Shared ReadOnly fKeyCodes As New Dictionary(Of Integer, Keys) From {
        {KEY_INPUT_ESCAPE, Keys.Escape}, {KEY_INPUT_Z, Keys.Z}, {KEY_INPUT_X, Keys.X},
        {KEY_INPUT_C, Keys.C}, {KEY_INPUT_SPACE, Keys.Space}, {KEY_INPUT_UP, Keys.Up},
        {KEY_INPUT_LEFT, Keys.Left}, {KEY_INPUT_RIGHT, Keys.Right}, {KEY_INPUT_DOWN, Keys.Down}}
    ''' <summary>
    ''' Only these letter, arrow and Space keys set pad bits; DxLib's default keyboard map also sets
    ''' directions from the number pad and PAD_INPUT_9 from Escape, which give no bits here.
    ''' </summary>
    Private Shared ReadOnly fPadKeys As New Dictionary(Of Keys, Integer) From {
        {Keys.Down, PAD_INPUT_DOWN}, {Keys.Left, PAD_INPUT_LEFT}, {Keys.Right, PAD_INPUT_RIGHT},
        {Keys.Up, PAD_INPUT_UP}, {Keys.Z, PAD_INPUT_1}, {Keys.X, PAD_INPUT_2}, {Keys.C, PAD_INPUT_3},
        {Keys.A, PAD_INPUT_4}, {Keys.S, PAD_INPUT_5}, {Keys.D, PAD_INPUT_6}, {Keys.Q, PAD_INPUT_7},
        {Keys.W, PAD_INPUT_8}, {Keys.Space, PAD_INPUT_10}}

    Private Class GameWindow
        Inherits Form
        Public fFront As New Bitmap(SCREEN_W, SCREEN_H)
        Public fClosed As Boolean

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            KeyPreview = True
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            e.Graphics.DrawImage(fFront, New Rectangle(Point.Empty, ClientSize))
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            fHeld.Add(e.KeyCode)
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            fHeld.Remove(e.KeyCode)
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            fClosed = True
        End Sub
    End Class

    ''' <summary>
    ''' The mode is only recorded for the next DxLib_Init; unlike DxLib, calling this after
    ''' initialisation does not switch the open window.
    ''' </summary>
    Public Shared Function ChangeWindowMode(ByVal Flag As Integer) As Integer
        fWindowMode = Flag
        Return 0
    End Function

    Public Shared Function DxLib_Init() As Integer
        Try
            fWindow = New GameWindow()
            fWindow.Text = fTitle
            If fWindowMode = 0 Then
                fWindow.FormBorderStyle = FormBorderStyle.None
                fWindow.StartPosition = FormStartPosition.Manual
                fWindow.Bounds = Screen.PrimaryScreen.Bounds
            Else
                fWindow.FormBorderStyle = FormBorderStyle.FixedSingle
                fWindow.MaximizeBox = False
                fWindow.ClientSize = New Size(SCREEN_W, SCREEN_H)
            End If
            fBack = New Bitmap(SCREEN_W, SCREEN_H)
            fDraw = Graphics.FromImage(fBack)
            fWindow.Show()
            fWindow.Activate()
            Return 0
        Catch ex As Exception
            fWindow = Nothing
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Only the window and drawing surface are released; loaded graphics, sounds and the handle
    ''' counter stay, so old handles still work after a new DxLib_Init, whereas DxLib_End in DxLib
    ''' frees all of them.
    ''' </summary>
    Public Shared Function DxLib_End() As Integer
        If fWindow IsNot Nothing Then
            fWindow.Close()
            fWindow.Dispose()
            fWindow = Nothing
            fDraw.Dispose()
            fDraw = Nothing
        End If
        Return 0
    End Function

    Public Shared Function SetWindowText(ByVal WindowText As String) As Integer
        fTitle = WindowText
        If fWindow IsNot Nothing Then fWindow.Text = WindowText
        Return 0
    End Function

    Public Shared Function SetMainWindowText(ByVal WindowText As String) As Integer
        Return SetWindowText(WindowText)
    End Function

    Public Shared Function SetDrawScreen(ByVal DrawScreen As Integer) As Integer
        ' Only the back buffer is drawn to; ScreenFlip shows it.
        Return If(fDraw Is Nothing, -1, 0)
    End Function

    Public Shared Function ProcessMessage() As Integer
        If fWindow Is Nothing Then Return -1
        Application.DoEvents()
        Return If(fWindow.fClosed, -1, 0)
    End Function

    Public Shared Function ScreenFlip() As Integer
        If fDraw Is Nothing Then Return -1
        Using vFront As Graphics = Graphics.FromImage(fWindow.fFront)
            vFront.DrawImageUnscaled(fBack, 0, 0)
        End Using
        fWindow.Invalidate()
        fWindow.Update()

        ' Stands for the wait on the vertical sync: about 60 frames a second.
        Dim vWait As Long = 16 - fClock.ElapsedMilliseconds
        If vWait > 0 Then Thread.Sleep(CInt(vWait))
        fClock.Restart()
        Return 0
    End Function

    Public Shared Function ClearDrawScreen() As Integer
        If fDraw Is Nothing Then Return -1
        fDraw.Clear(Color.Black)
        Return 0
    End Function

    Public Shared Function GetColor(ByVal Red As Integer, ByVal Green As Integer, ByVal Blue As Integer) As UInteger
        Return CUInt((Red And &HFF) << 16 Or (Green And &HFF) << 8 Or (Blue And &HFF))
    End Function

    Private Shared Function ToColor(ByVal pColor As UInteger) As Color
        Return Color.FromArgb(CInt(pColor >> 16 And &HFF), CInt(pColor >> 8 And &HFF), CInt(pColor And &HFF))
    End Function

    Public Shared Function DrawBox(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal Color As UInteger, ByVal FillFlag As Integer) As Integer
        If fDraw Is Nothing Then Return -1
        If FillFlag <> 0 Then
            Using vBrush As New SolidBrush(ToColor(Color))
                fDraw.FillRectangle(vBrush, x1, y1, x2 - x1, y2 - y1)
            End Using
        Else
            Using vPen As New Pen(ToColor(Color))
                fDraw.DrawRectangle(vPen, x1, y1, x2 - x1 - 1, y2 - y1 - 1)
            End Using
        End If
        Return 0
    End Function

    Public Shared Function DrawString(ByVal x As Integer, ByVal y As Integer, ByVal [String] As String, ByVal Color As UInteger) As Integer
        If fDraw Is Nothing Then Return -1
        Using vBrush As New SolidBrush(ToColor(Color))
            fDraw.DrawString([String], fFont, vBrush, x, y)
        End Using
        Return 0
    End Function

    ' The image for a handle, with black left out when the trans flag is on; Nothing when drawing
    ' can't be done.
    Private Shared Function Graph(ByVal pHnd As Integer, ByVal pTrans As Integer) As Bitmap
        If fDraw Is Nothing OrElse Not fGraphs.ContainsKey(pHnd) Then Return Nothing
        Return fGraphs(pHnd)(If(pTrans <> 0, 1, 0))
    End Function

    Public Shared Function DrawGraph(ByVal x As Integer, ByVal y As Integer, ByVal GrHandle As Integer, ByVal TransFlag As Integer) As Integer
        Dim vImg As Bitmap = Graph(GrHandle, TransFlag)
        If vImg Is Nothing Then Return -1
        fDraw.DrawImage(vImg, x, y, vImg.Width, vImg.Height)
        Return 0
    End Function

    Public Shared Function DrawExtendGraph(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal GrHandle As Integer, ByVal TransFlag As Integer) As Integer
        Dim vImg As Bitmap = Graph(GrHandle, TransFlag)
        If vImg Is Nothing Then Return -1
        fDraw.DrawImage(vImg, x1, y1, x2 - x1, y2 - y1)
        Return 0
    End Function

    Public Shared Function DrawRectGraph(ByVal DestX As Integer, ByVal DestY As Integer, ByVal SrcX As Integer, ByVal SrcY As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal GraphHandle As Integer, ByVal TransFlag As Integer, ByVal TurnFlag As Integer) As Integer
        Dim vImg As Bitmap = Graph(GraphHandle, TransFlag)
        If vImg Is Nothing Then Return -1
        ' The turn flag mirrors the part left to right.
        Dim vLeft As Integer = If(TurnFlag <> 0, DestX + Width, DestX)
        Dim vRight As Integer = If(TurnFlag <> 0, DestX, DestX + Width)
        Dim vDest() As Point = {New Point(vLeft, DestY), New Point(vRight, DestY), New Point(vLeft, DestY + Height)}
        fDraw.DrawImage(vImg, vDest, New Rectangle(SrcX, SrcY, Width, Height), GraphicsUnit.Pixel)
        Return 0
    End Function

    Public Shared Function DrawRotaGraph(ByVal x As Integer, ByVal y As Integer, ByVal ExRate As Double, ByVal Angle As Double, ByVal GrHandle As Integer, ByVal TransFlag As Integer, ByVal TurnFlag As Integer) As Integer
        Dim vImg As Bitmap = Graph(GrHandle, TransFlag)
        If vImg Is Nothing Then Return -1
        Dim vState = fDraw.Save()
        fDraw.TranslateTransform(x, y)
        fDraw.RotateTransform(CSng(Angle * 180.0 / Math.PI))
        fDraw.ScaleTransform(CSng(If(TurnFlag <> 0, -ExRate, ExRate)), CSng(ExRate))
        fDraw.DrawImage(vImg, -vImg.Width / 2.0F, -vImg.Height / 2.0F, vImg.Width, vImg.Height)
        fDraw.Restore(vState)
        Return 0
    End Function

    ' Paths come with backslashes, as on Windows.
    Private Shared Function LocalPath(ByVal pFile As String) As String
        Return pFile.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    Public Shared Function LoadGraph(ByVal FileName As String) As Integer
        Try
            Dim vImg As Bitmap
            Using vFile As New Bitmap(LocalPath(FileName))
                vImg = New Bitmap(vFile)
            End Using
            Dim vTrans As New Bitmap(vImg)
            vTrans.MakeTransparent(Color.Black)
            fGraphs(fNextHnd) = {vImg, vTrans}
        Catch ex As Exception
            Return -1
        End Try
        fNextHnd += 1
        Return fNextHnd - 1
    End Function

    Public Shared Function GetGraphSize(ByVal GrHandle As Integer, ByRef SizeXBuf As Integer, ByRef SizeYBuf As Integer) As Integer
        If Not fGraphs.ContainsKey(GrHandle) Then Return -1
        SizeXBuf = fGraphs(GrHandle)(0).Width
        SizeYBuf = fGraphs(GrHandle)(0).Height
        Return 0
    End Function

    ''' <summary>
    ''' A code other than the nine in fKeyCodes always gives 0 here, while DxLib reports any key on
    ''' the keyboard.
    ''' </summary>
    Public Shared Function CheckHitKey(ByVal KeyCode As Integer) As Integer
        Return If(fKeyCodes.ContainsKey(KeyCode) AndAlso fHeld.Contains(fKeyCodes(KeyCode)), 1, 0)
    End Function

    Public Shared Function GetJoypadInputState(ByVal InputType As Integer) As Integer
        ' There is no joypad here: only the keyboard part of the input type is read.
        Dim vBits As Integer = 0
        If (InputType And &H1000) = 0 Then Return 0
        For Each vKey As Keys In fHeld
            If fPadKeys.ContainsKey(vKey) Then vBits = vBits Or fPadKeys(vKey)
        Next
        Return vBits
    End Function

    ''' <summary>
    ''' Only checks that the file exists and keeps its name; nothing is decoded, so a file DxLib
    ''' could not load still gets a handle here.
    ''' </summary>
    Public Shared Function LoadSoundMem(ByVal FileName As String) As Integer
        If Not File.Exists(LocalPath(FileName)) Then Return -1
        fSounds(fNextHnd) = FileName
        fNextHnd += 1
        Return fNextHnd - 1
    End Function

    Public Shared Function PlaySoundMem(ByVal SoundHandle As Integer, ByVal PlayType As Integer) As Integer
        If Not fSounds.ContainsKey(SoundHandle) Then Return -1
        Console.WriteLine("sound: play " & fSounds(SoundHandle) & If(PlayType = DX_PLAYTYPE_LOOP, " (loop)", " (once)"))
        Return 0
    End Function

    Public Shared Function StopSoundMem(ByVal SoundHandle As Integer) As Integer
        If Not fSounds.ContainsKey(SoundHandle) Then Return -1
        Console.WriteLine("sound: stop " & fSounds(SoundHandle))
        Return 0
    End Function

    Public Shared Function GetRand(ByVal RandMax As Integer) As Integer
        Return fRand.Next(0, RandMax + 1)
    End Function

    Public Shared Function WaitTimer(ByVal WaitTime As Integer) As Integer
        Thread.Sleep(WaitTime)
        Return 0
    End Function

End Class
