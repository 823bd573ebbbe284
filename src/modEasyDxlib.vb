' Thin wrappers that forward to DxLib's DX functions and return their integer results unchanged,
' so callers such as GameScreen.DrawEx use short E-prefixed names. Only EStick2 and Radian add
' logic of their own. EStick2 reads the joypad bitmask once and reports DTRUE or DFALSE for a
' single control, accepting either a pad constant or the matching keyboard constant. Radian
' converts degrees to radians.
Imports DxLibDLL

Module modEasyDxlib
    ''' <summary>
    ''' Integer flags that EStick2 returns in place of Boolean.
    ''' </summary>
    Public Const DTRUE As Integer = 1
    Public Const DFALSE As Integer = 0

    '設定系
    Public Function ESetTitle(inTitle As String) As Integer
        Return DxLibDLL.DX.SetMainWindowText(inTitle)
    End Function

    '基本
    Public Function ELoad(inFile As String) As Integer
        ' GameScreen stores the returned handle and skips drawing while its handle is -1.
        Return DxLibDLL.DX.LoadGraph(inFile)
    End Function

    Public Function EClear() As Integer
        Return DxLibDLL.DX.ClearDrawScreen()

    End Function

    Public Function EDraw(inX As Integer, inY As Integer, inHnd As Integer, inTrans As Integer) As Integer
        Return DxLibDLL.DX.DrawGraph(inX, inY, inHnd, inTrans)

    End Function

    Public Function EDrawEx(inX1 As Integer, inY1 As Integer, inX2 As Integer, inY2 As Integer, inHnd As Integer, inTrans As Integer) As Integer
        Return DxLibDLL.DX.DrawExtendGraph(inX1, inY1, inX2, inY2, inHnd, inTrans)

    End Function

    Public Function EDrawRo(inX As Integer, inY As Integer, inExtRate As Double, inAngle As Double, inHnd As Integer, inTrans As Integer, inTurnFlag As Integer) As Integer
        Return DxLibDLL.DX.DrawRotaGraph(inX, inY, inExtRate, inAngle, inHnd, inTrans, inTurnFlag)

    End Function

    ''' <summary>
    ''' Copies the inW by inH region that starts at (inStartX, inStartY) in image inHnd to screen
    ''' position (inX, inY); GameScreen.DrawEx relies on this argument order.
    ''' </summary>
    Public Function EDrawRe(inX As Integer, inY As Integer, inStartX As Integer, inStartY As Integer, inW As Integer, inH As Integer, inHnd As Integer, inTrans As Integer, inTurnFlag As Integer) As Integer
        Return DxLibDLL.DX.DrawRectGraph(inX, inY, inStartX, inStartY, inW, inH, inHnd, inTrans, inTurnFlag)

    End Function

    Public Function EFlip() As Integer
        Return DxLibDLL.DX.ScreenFlip()

    End Function

    '入力
    Public Function EInKey(inKey As Integer) As Integer
        Return DxLibDLL.DX.CheckHitKey(inKey)

    End Function

    Public Function EStick1(inType As Integer) As Integer
        Return DxLibDLL.DX.GetJoypadInputState(inType)

    End Function

    ''' <summary>
    ''' Each Case accepts both the PAD_INPUT_ and the KEY_INPUT_ constant for one control, but the
    ''' test always checks the pad bit in vStk, so a keyboard code is translated to a pad bit rather
    ''' than read through CheckHitKey. For example, inKey = KEY_INPUT_Z tests PAD_INPUT_A.
    ''' </summary>
    Public Function EStick2(inType As Integer, inKey As Integer) As Integer
        Dim vRet As Integer
        ' The input state is read once, so the chosen bit is tested against a single snapshot.
        Dim vStk As Integer = EStick1(inType)
        Select Case inKey
            Case DX.PAD_INPUT_UP, DX.KEY_INPUT_UP
                If (vStk And DX.PAD_INPUT_UP) = 0 Then
                    vRet = DFALSE
                Else
                    vRet = DTRUE
                End If
            Case DX.PAD_INPUT_DOWN, DX.KEY_INPUT_DOWN
                If (vStk And DX.PAD_INPUT_DOWN) = 0 Then
                    vRet = DFALSE
                Else
                    vRet = DTRUE
                End If
            Case DX.PAD_INPUT_LEFT, DX.KEY_INPUT_LEFT
                If (vStk And DX.PAD_INPUT_LEFT) = 0 Then
                    vRet = DFALSE
                Else
                    vRet = DTRUE
                End If
            Case DX.PAD_INPUT_RIGHT, DX.KEY_INPUT_RIGHT
                If (vStk And DX.PAD_INPUT_RIGHT) = 0 Then
                    vRet = DFALSE
                Else
                    vRet = DTRUE
                End If

            ' Keyboard Z, X and C map to pad buttons A, B and C.
            Case DX.PAD_INPUT_A, DX.KEY_INPUT_Z
                If (vStk And DX.PAD_INPUT_A) = 0 Then
                    vRet = DFALSE
                Else
                    vRet = DTRUE
                End If
            Case DX.PAD_INPUT_B, DX.KEY_INPUT_X
                If (vStk And DX.PAD_INPUT_B) = 0 Then
                    vRet = DFALSE
                Else
                    vRet = DTRUE
                End If
            Case DX.PAD_INPUT_C, DX.KEY_INPUT_C
                If (vStk And DX.PAD_INPUT_C) = 0 Then
                    vRet = DFALSE
                Else
                    vRet = DTRUE
                End If
            ' Space maps to pad button 10.
            Case DX.PAD_INPUT_10, DX.KEY_INPUT_SPACE
                If (vStk And DX.PAD_INPUT_10) = 0 Then
                    vRet = DFALSE
                Else
                    vRet = DTRUE
                End If
            ' Any other code yields DFALSE instead of an error.
            Case Else
                vRet = DFALSE

        End Select
        Return vRet

    End Function

    Public Function EWait(inTime As Integer) As Integer
        Return DxLibDLL.DX.WaitTimer(inTime)

    End Function

    Public Function EWrite(inX As Integer, inY As Integer, inText As String, inColor As Long) As Integer
        ' CUInt narrows inColor, so a value below 0 or above UInteger.MaxValue raises an
        ' OverflowException.
        Return DxLibDLL.DX.DrawString(inX, inY, inText, CUInt(inColor))

    End Function

    '中級
    Public Function EMLoad(inFile As String) As Integer
        ' The returned sound handle is what EMPlay and EMStop take.
        Return DxLibDLL.DX.LoadSoundMem(inFile)

    End Function

    Public Function EMPlay(inHnd As Integer, inPlayType As Integer) As Integer
        Return DxLibDLL.DX.PlaySoundMem(inHnd, inPlayType)

    End Function

    Public Function EMStop(inHnd As Integer) As Integer
        Return DxLibDLL.DX.StopSoundMem(inHnd)

    End Function

    Public Function Radian(inAngle As Integer) As Double
        ' Multiplies degrees by 3.14157 / 180; for example, 90 gives about 1.5708.
        Return 3.14157 / 180 * inAngle

    End Function

End Module
