''' <summary>
''' Reads the combined keyboard and first-pad state from DX Library as one bit mask and turns it
''' into a JoyPadInfo. Nothing is kept between calls, so each Stick call reports only what is held
''' right now, with no press or release edges; Ka tracks those itself through its push flag.
''' </summary>
Module JoyPadModule

    Function Stick() As JoyPadInfo

        Dim mRet As JoyPadInfo
        ' Maps trigger slot i to its pad bit, so slot 0 tests PAD_INPUT_1 and slot 7 tests
        ' PAD_INPUT_8.
        Dim mStk(7) As Integer
        Dim i As Integer
        Dim mJP As Integer

        mStk(0) = DxLibDLL.DX.PAD_INPUT_1
        mStk(1) = DxLibDLL.DX.PAD_INPUT_2
        mStk(2) = DxLibDLL.DX.PAD_INPUT_3
        mStk(3) = DxLibDLL.DX.PAD_INPUT_4
        mStk(4) = DxLibDLL.DX.PAD_INPUT_5
        mStk(5) = DxLibDLL.DX.PAD_INPUT_6
        mStk(6) = DxLibDLL.DX.PAD_INPUT_7
        mStk(7) = DxLibDLL.DX.PAD_INPUT_8

        mRet = New JoyPadInfo()

        ' DX_INPUT_KEY_PAD1 merges keyboard keys and pad 1 into the same bits.
        mJP = DxLibDLL.DX.GetJoypadInputState(DxLibDLL.DX.DX_INPUT_KEY_PAD1)

        If (mJP And DxLibDLL.DX.PAD_INPUT_UP) <> 0 Then
            mRet.Up = 1
        Else
            mRet.Up = 0
        End If

        If (mJP And DxLibDLL.DX.PAD_INPUT_DOWN) <> 0 Then
            mRet.Down = 1
        Else
            mRet.Down = 0
        End If

        If (mJP And DxLibDLL.DX.PAD_INPUT_LEFT) <> 0 Then
            mRet.Left = 1
        Else
            mRet.Left = 0
        End If

        If (mJP And DxLibDLL.DX.PAD_INPUT_RIGHT) <> 0 Then
            mRet.Right = 1
        Else
            mRet.Right = 0
        End If

        For i = 0 To 7
            If (mJP And mStk(i)) <> 0 Then
                mRet.SetTrig(i, 1)
            Else
                mRet.SetTrig(i, 0)
            End If
        Next i

        ' PAD_INPUT_10 becomes Start; PAD_INPUT_9 is not read.
        If (mJP And DxLibDLL.DX.PAD_INPUT_10) <> 0 Then
            mRet.Start = 1
        Else
            mRet.Start = 0
        End If

        Return mRet

    End Function


End Module
