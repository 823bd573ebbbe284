' Stand-in for the DX Library's .NET wrapper (DxLibDLL.DX), which is a Windows-only native
' renderer. It holds only the members Syunrai calls: a 640x480 Windows Forms window with a back
' buffer drawn through System.Drawing, keys read from that window, a joypad that exists only when
' the environment variable DXLIB_JOYPAD is 1 (it then answers from the same keys), and sounds that
' play nothing but print one line each to standard output.

Namespace DxLibDLL

    Public Class DX

        Public Const DX_SCREEN_BACK As Integer = -2

        Public Const KEY_INPUT_ESCAPE As Integer = &H1
        Public Const KEY_INPUT_Z As Integer = &H2C
        Public Const KEY_INPUT_X As Integer = &H2D
        Public Const KEY_INPUT_C As Integer = &H2E
        Public Const KEY_INPUT_SPACE As Integer = &H39
        Public Const KEY_INPUT_UP As Integer = &HC8
        Public Const KEY_INPUT_LEFT As Integer = &HCB
        Public Const KEY_INPUT_RIGHT As Integer = &HCD
        Public Const KEY_INPUT_DOWN As Integer = &HD0

        Public Const PAD_INPUT_UP As Integer = &H1
        Public Const PAD_INPUT_DOWN As Integer = &H2
        Public Const PAD_INPUT_LEFT As Integer = &H4
        Public Const PAD_INPUT_RIGHT As Integer = &H8
        Public Const PAD_INPUT_A As Integer = &H10
        Public Const PAD_INPUT_B As Integer = &H20
        Public Const PAD_INPUT_C As Integer = &H40
        Public Const PAD_INPUT_10 As Integer = &H80

        Private Shared ReadOnly fKeys As New Dictionary(Of Integer, Keys) From {
            {KEY_INPUT_ESCAPE, Keys.Escape}, {KEY_INPUT_Z, Keys.Z}, {KEY_INPUT_X, Keys.X}, {KEY_INPUT_C, Keys.C},
            {KEY_INPUT_SPACE, Keys.Space}, {KEY_INPUT_UP, Keys.Up}, {KEY_INPUT_LEFT, Keys.Left},
            {KEY_INPUT_RIGHT, Keys.Right}, {KEY_INPUT_DOWN, Keys.Down}}
        Private Shared ReadOnly fPadKeys As New Dictionary(Of Integer, Integer) From {
            {KEY_INPUT_UP, PAD_INPUT_UP}, {KEY_INPUT_DOWN, PAD_INPUT_DOWN}, {KEY_INPUT_LEFT, PAD_INPUT_LEFT},
            {KEY_INPUT_RIGHT, PAD_INPUT_RIGHT}, {KEY_INPUT_Z, PAD_INPUT_A}, {KEY_INPUT_X, PAD_INPUT_B},
            {KEY_INPUT_C, PAD_INPUT_C}, {KEY_INPUT_SPACE, PAD_INPUT_10}}

        Private Shared fWindowMode As Integer = 1
        Private Shared fTitle As String = ""
        Private Shared fForm As GameWindow
        Private Shared fBack As Bitmap
        Private Shared fScreen As Integer
        Private Shared fTrans As Color = Color.Black
        Private Shared fBright As Integer() = {255, 255, 255}
        Private Shared ReadOnly fHeld As New HashSet(Of Keys)
        Private Shared ReadOnly fGraphs As New List(Of Bitmap)
        Private Shared ReadOnly fSounds As New List(Of String)
        Private Shared ReadOnly fRand As New Random()

        ''' <summary>
        ''' The game window: arrows count as input keys, and the keys held are kept in fHeld.
        ''' </summary>
        Private Class GameWindow
            Inherits Form

            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Return True
            End Function

            Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
                fHeld.Add(e.KeyCode)
            End Sub

            Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
                fHeld.Remove(e.KeyCode)
            End Sub

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                If fBack IsNot Nothing Then e.Graphics.DrawImageUnscaled(fBack, 0, 0)
            End Sub
        End Class

        ' Window
        Public Shared Function ChangeWindowMode(pFlag As Integer) As Integer
            ' Only DxLib_Init reads the mode here, so a call after it changes nothing. The DX
            ' Library instead switches the open window between windowed and full screen.
            fWindowMode = pFlag
            Return 0
        End Function

        Public Shared Function SetWindowText(pText As String) As Integer
            fTitle = pText
            If fForm IsNot Nothing Then fForm.Text = pText
            Return 0
        End Function

        Public Shared Function SetMainWindowText(pText As String) As Integer
            Return SetWindowText(pText)
        End Function

        Public Shared Function DxLib_Init() As Integer
            fForm = New GameWindow With {.Text = fTitle, .ClientSize = New Size(640, 480), .BackColor = Color.Black}
            If fWindowMode = 0 Then
                fForm.FormBorderStyle = FormBorderStyle.None
                fForm.WindowState = FormWindowState.Maximized
            Else
                fForm.FormBorderStyle = FormBorderStyle.FixedSingle
                fForm.MaximizeBox = False
            End If
            fBack = New Bitmap(640, 480)
            fForm.Show()
            fForm.Activate()
            Return 0
        End Function

        ''' <summary>
        ''' Application.Exit here closes every form of the process, not only the game window, which
        ''' the DX Library's end call does not do.
        ''' </summary>
        Public Shared Function DxLib_End() As Integer
            If fForm IsNot Nothing Then fForm.Close()
            fForm = Nothing
            Application.Exit()
            Return 0
        End Function

        ''' <summary>
        ''' Returns -1 when there is no open game window, else 0.
        ''' </summary>
        Public Shared Function ProcessMessage() As Integer
            Application.DoEvents()
            If fForm Is Nothing OrElse fForm.IsDisposed Then Return -1
            Return 0
        End Function

        Public Shared Function WaitTimer(pTime As Integer) As Integer
            Threading.Thread.Sleep(pTime)
            Return 0
        End Function

        ''' <summary>
        ''' 0 to pMax inclusive.
        ''' </summary>
        Public Shared Function GetRand(pMax As Integer) As Integer
            Return fRand.Next(pMax + 1)
        End Function

        ' Drawing
        Public Shared Function SetDrawScreen(pScreen As Integer) As Integer
            fScreen = pScreen
            Return 0
        End Function

        ''' <summary>
        ''' This copies the back buffer and returns at once. The DX Library by default waits for the
        ''' vertical sync here, so frame pacing in this stub rests on WaitTimer alone.
        ''' </summary>
        Public Shared Function ScreenFlip() As Integer
            If fForm Is Nothing OrElse fForm.IsDisposed Then Return -1
            Using vG As Graphics = fForm.CreateGraphics()
                vG.DrawImageUnscaled(fBack, 0, 0)
            End Using
            Return 0
        End Function

        Public Shared Function ClearDrawScreen() As Integer
            Return Paint(Sub(pG) pG.Clear(Color.Black))
        End Function

        Public Shared Function LoadGraph(pFile As String) As Integer
            Dim vFile As String = pFile.Replace("\"c, Path.DirectorySeparatorChar)
            If Not File.Exists(vFile) Then Return -1
            Try
                Using vImg As Image = Image.FromFile(vFile)
                    fGraphs.Add(New Bitmap(vImg))
                End Using
            Catch ex As OutOfMemoryException
                Return -1
            End Try
            Return fGraphs.Count - 1
        End Function

        Public Shared Function SetTransColor(pR As Integer, pG As Integer, pB As Integer) As Integer
            fTrans = Color.FromArgb(pR, pG, pB)
            Return 0
        End Function

        Public Shared Function SetDrawBright(pR As Integer, pG As Integer, pB As Integer) As Integer
            fBright = {pR, pG, pB}
            Return 0
        End Function

        Public Shared Function DrawGraph(pX As Integer, pY As Integer, pHnd As Integer, pTrans As Integer) As Integer
            If Not IsGraph(pHnd) Then Return -1
            Return DrawRectGraph(pX, pY, 0, 0, fGraphs(pHnd).Width, fGraphs(pHnd).Height, pHnd, pTrans, 0)
        End Function

        Public Shared Function DrawRectGraph(pX As Integer, pY As Integer, pSrcX As Integer, pSrcY As Integer, pW As Integer, pH As Integer, pHnd As Integer, pTrans As Integer, pTurn As Integer) As Integer
            Return Blit(pHnd, New Rectangle(pSrcX, pSrcY, pW, pH), New RectangleF(pX, pY, pW, pH), 0, pTrans, pTurn)
        End Function

        Public Shared Function DrawExtendGraph(pX1 As Integer, pY1 As Integer, pX2 As Integer, pY2 As Integer, pHnd As Integer, pTrans As Integer) As Integer
            If Not IsGraph(pHnd) Then Return -1
            Return Blit(pHnd, New Rectangle(Point.Empty, fGraphs(pHnd).Size), RectangleF.FromLTRB(pX1, pY1, pX2, pY2), 0, pTrans, 0)
        End Function

        Public Shared Function DrawRotaGraph(pX As Integer, pY As Integer, pExtRate As Double, pAngle As Double, pHnd As Integer, pTrans As Integer, pTurn As Integer) As Integer
            If Not IsGraph(pHnd) Then Return -1
            Dim vW As Single = CSng(fGraphs(pHnd).Width * pExtRate)
            Dim vH As Single = CSng(fGraphs(pHnd).Height * pExtRate)
            Return Blit(pHnd, New Rectangle(Point.Empty, fGraphs(pHnd).Size), New RectangleF(pX - vW / 2, pY - vH / 2, vW, vH), pAngle, pTrans, pTurn)
        End Function

        Public Shared Function GetColor(pR As Integer, pG As Integer, pB As Integer) As UInteger
            Return CUInt((pR << 16) Or (pG << 8) Or pB)
        End Function

        Public Shared Function DrawString(pX As Integer, pY As Integer, pText As String, pColor As UInteger) As Integer
            Dim vColor As Color = Color.FromArgb(CInt((pColor >> 16) And 255UI) * fBright(0) \ 255,
                                                 CInt((pColor >> 8) And 255UI) * fBright(1) \ 255,
                                                 CInt(pColor And 255UI) * fBright(2) \ 255)
            Return Paint(Sub(pG)
                             Using vBrush As New SolidBrush(vColor)
                                 pG.DrawString(pText, Control.DefaultFont, vBrush, pX, pY)
                             End Using
                         End Sub)
        End Function

        ''' <summary>
        ''' Draws the part pSrc of a graph into pDest, turned pAngle radians about its centre and
        ''' mirrored when pTurn is 1; the transparent colour is left out when pTrans is 1, and the
        ''' colours are scaled by SetDrawBright.
        ''' </summary>
        Private Shared Function Blit(pHnd As Integer, pSrc As Rectangle, pDest As RectangleF, pAngle As Double, pTrans As Integer, pTurn As Integer) As Integer
            If Not IsGraph(pHnd) Then Return -1
            Using vAttr As New ImageAttributes()
                If pTrans = 1 Then vAttr.SetColorKey(fTrans, fTrans)
                If fBright(0) < 255 Or fBright(1) < 255 Or fBright(2) < 255 Then
                    Dim vMatrix As New ColorMatrix()
                    vMatrix.Matrix00 = fBright(0) / 255.0F
                    vMatrix.Matrix11 = fBright(1) / 255.0F
                    vMatrix.Matrix22 = fBright(2) / 255.0F
                    vAttr.SetColorMatrix(vMatrix)
                End If
                Return Paint(Sub(pG)
                                 pG.TranslateTransform(pDest.X + pDest.Width / 2, pDest.Y + pDest.Height / 2)
                                 pG.RotateTransform(CSng(pAngle * 180 / Math.PI))
                                 pG.ScaleTransform(If(pTurn = 1, -1, 1), 1)
                                 pG.DrawImage(fGraphs(pHnd), New Rectangle(CInt(-pDest.Width / 2), CInt(-pDest.Height / 2), CInt(pDest.Width), CInt(pDest.Height)),
                                              pSrc.X, pSrc.Y, pSrc.Width, pSrc.Height, GraphicsUnit.Pixel, vAttr)
                             End Sub)
            End Using
        End Function

        ''' <summary>
        ''' Runs one drawing on the back buffer, shown at once unless the back screen is the target.
        ''' </summary>
        Private Shared Function Paint(pDraw As Action(Of Graphics)) As Integer
            If fBack Is Nothing Then Return -1
            Using vG As Graphics = Graphics.FromImage(fBack)
                pDraw(vG)
            End Using
            If fScreen <> DX_SCREEN_BACK Then ScreenFlip()
            Return 0
        End Function

        Private Shared Function IsGraph(pHnd As Integer) As Boolean
            Return pHnd >= 0 And pHnd < fGraphs.Count
        End Function

        ' Input
        Public Shared Function CheckHitKey(pKey As Integer) As Integer
            ' Only the nine keys in fKeys can report 1; any other key code gives 0 even while
            ' held, whereas the DX Library reads every key.
            If fKeys.ContainsKey(pKey) AndAlso fHeld.Contains(fKeys(pKey)) Then Return 1
            Return 0
        End Function

        Public Shared Function GetJoypadNum() As Integer
            Return If(Environment.GetEnvironmentVariable("DXLIB_JOYPAD") = "1", 1, 0)
        End Function

        ''' <summary>
        ''' Pad 1, when there is one, answers from the keys held in the game window.
        ''' </summary>
        Public Shared Function GetJoypadInputState(pInputType As Integer) As Integer
            Dim vState As Integer = 0
            ' Any input type other than 1 gives 0 here. The DX Library also answers for its other
            ' pads and for types that combine a pad with the keyboard.
            If pInputType <> 1 Or GetJoypadNum() = 0 Then Return 0
            For Each vPair As KeyValuePair(Of Integer, Integer) In fPadKeys
                If CheckHitKey(vPair.Key) = 1 Then vState = vState Or vPair.Value
            Next
            Return vState
        End Function

        ' Sound
        Public Shared Function LoadSoundMem(pFile As String) As Integer
            If Not File.Exists(pFile.Replace("\"c, Path.DirectorySeparatorChar)) Then Return -1
            fSounds.Add(pFile)
            Return fSounds.Count - 1
        End Function

        ''' <summary>
        ''' Plays nothing; prints the file and whether it would play once or loop (type 3).
        ''' </summary>
        Public Shared Function PlaySoundMem(pHnd As Integer, pPlayType As Integer) As Integer
            If pHnd < 0 Or pHnd >= fSounds.Count Then Return -1
            Console.WriteLine("sound: " & If(pPlayType = 3, "loop ", "play ") & fSounds(pHnd))
            Return 0
        End Function

        Public Shared Function StopSoundMem(pHnd As Integer) As Integer
            If pHnd < 0 Or pHnd >= fSounds.Count Then Return -1
            Console.WriteLine("sound: stop " & fSounds(pHnd))
            Return 0
        End Function

    End Class

End Namespace
