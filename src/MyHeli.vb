''' <summary>
''' Handles the MyHeli character: MoveEx moves it and keeps it inside the given GameScreen, UpLevel
''' raises the fire level to at most 2 and turns each further raise into a score bonus, and Fire
''' spawns one or three Shot objects into the shared oShot pool through MakeShot. Fire reads fLev.
''' ResetLevel sets fLev to 1; before that it is 0, and Fire then spawns nothing.
''' </summary>
Public Class MyHeli
    Inherits Chara

    Private fLev As Integer

    Public Sub MoveEx(pX As Integer, pY As Integer, ByVal pGs As GameScreen)

        ' Move first, then clamp each edge. With a screen at X 160 and Width 320 and a Width of
        ' 32, X ends up between 160 and 448.
        Move(pX, pY)
        If X < pGs.X Then
            X = pGs.X
        End If
        If X + Width > pGs.X + pGs.Width Then
            X = pGs.X + pGs.Width - Width
        End If
        If Y < pGs.Y Then
            Y = pGs.Y
        End If
        If Y + Height > pGs.Y + pGs.Height Then
            Y = pGs.Y + pGs.Height - Height
        End If

    End Sub

    Public Sub ResetLevel()
        fLev = 1
    End Sub

    Public Sub UpLevel()

        EMPlay(vSHndLvUp, 1)

        fLev = fLev + 1
        ' Past level 2 the level stays at 2, and each call adds 100 times vBonusRate instead. A
        ' rate of 4 adds 400 and then doubles to 8.
        If fLev > 2 Then
            fLev = 2
            score += 100 * vBonusRate
            If score >= hiscore Then hiscore = score
            ' Only one extend happens per call, because vExtend moves on by EXTEND_PTS. A score
            ' that passes two thresholds at once gains the second only on a later capped call.
            If score >= vExtend Then
                EMPlay(vSHndLvUp, 1)
                vMyHelis += 1
                vExtend += EXTEND_PTS
            End If
            vBonusRate *= 2
            ' With the rate capped at 256, every bonus after that is 25600 points.
            If vBonusRate > 256 Then vBonusRate = 256
        End If

    End Sub

    Public Sub Fire()

        EMPlay(vSHndShot, 1)

        ' Level 2 fires three shots 20 apart around 270. Each MakeShot needs a free slot, so fewer
        ' shots appear when the pool is nearly full.
        Select Case fLev
            Case 1
                MakeShot(270)
            Case 2
                MakeShot(250)
                MakeShot(270)
                MakeShot(290)
        End Select

    End Sub

    Public Sub MakeShot(pAngle As Integer)
        For vCnt As Integer = 0 To SHOTS_MAX - 1
            ' Takes the first empty slot, and makes no shot when all SHOTS_MAX slots are filled. A
            ' slot is reused only once it holds Nothing again.
            If oShot(vCnt) Is Nothing Then
                oShot(vCnt) = New Shot
                ' Size comes before SetLocate because the location uses the shot's Width and
                ' Height. The shot is centred on MyHeli horizontally and placed just above its top
                ' edge.
                oShot(vCnt).SetSize(15, 32)
                oShot(vCnt).SetLocate(X + Width / 2 - oShot(vCnt).Width / 2, Y - oShot(vCnt).Height)
                oShot(vCnt).SetAngle(pAngle)
                Exit For
            End If
        Next
    End Sub

End Class
