Public Class Enemy
    Inherits Chara

    Protected fHnd As Integer
    Protected fVX As Integer
    Protected fVY As Integer
    Protected fPoint As Integer
    Private fPos As Integer
    Private fDrop As Integer
    Private fOut As Integer
    Private fRapid As Integer
    Private fRapidCnt As Integer

    ''' <summary>
    ''' Pos 0 is an air enemy: type 1 flies straight down, 2 down and aside (pDir 0 left, 1 right),
    ''' 3 up from the bottom, 4 down carrying an item (Drop 1). Pos 1 is a ground enemy moving by
    ''' pVX, pVY: type 1 is tankA, firing slowly, and 2 tankB, firing fast.
    ''' </summary>
    Public Sub SetType(pGs As GameScreen, pPos As Integer, pType As Integer, pDir As Integer, pVX As Integer, pVY As Integer)
        fPos = pPos
        If pPos = 0 Then
            fHnd = vHndEnemy((pType - 1) Mod 3)
            fPoint = 100 * pType
            fVY = AIR_SPD
            If pType = 2 Then
                If pDir = 0 Then
                    fVX = -AIR_SPD
                Else
                    fVX = AIR_SPD
                End If
            ElseIf pType = 3 Then
                fVY = -AIR_SPD
            ElseIf pType = 4 Then
                fDrop = 1
            End If
            SetRapid(ENEMY_RAPID_AIR)
        Else
            fHnd = vHndEnemy(pType + 2)
            fPoint = 300 * pType
            fVX = pVX
            fVY = pVY
            If pType = 1 Then
                SetRapid(ENEMY_RAPID_SLOW)
            Else
                SetRapid(ENEMY_RAPID_FAST)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires once every pRapid frames, divided by the loop's AttackRate.
    ''' </summary>
    Protected Sub SetRapid(pRapid As Integer)
        fRapid = pRapid / aLoopDiffData(vLoop).AttackRate
        fRapidCnt = fRapid
    End Sub

    ''' <summary>
    ''' Air enemies move every frame; ground ones take their own step only on the frames the map
    ''' scrolls (pShFlg 1). Out is 1 once any edge leaves the view, as for a Shot.
    ''' </summary>
    Public Sub MoveEx(pGs As GameScreen, pShFlg As Integer)
        If fPos = 0 Or pShFlg = 1 Then
            Move(fVX, fVY)
        End If

        fRapidCnt -= 1
        If fRapidCnt <= 0 Then
            fRapidCnt = fRapid
            Fire()
        End If

        fOut = 0
        If X < pGs.X Or X + Width > pGs.X + pGs.Width Or Y < pGs.Y Or Y + Height > pGs.Y + pGs.Height Then
            fOut = 1
        End If
    End Sub

    Public Sub DrawEx()
        Draw(fHnd)
    End Sub

    ''' <summary>
    ''' Sends a Ballet from this enemy's centre at the helicopter's centre, in the first free slot.
    ''' </summary>
    Public Sub Fire()
        Dim vDX As Double = oMyHeli.X + oMyHeli.Width / 2 - (X + Width / 2)
        Dim vDY As Double = oMyHeli.Y + oMyHeli.Height / 2 - (Y + Height / 2)
        For vCnt As Integer = 0 To BALLETS_MAX - 1
            If oBallet(vCnt) Is Nothing Then
                oBallet(vCnt) = New Ballet
                oBallet(vCnt).SetSize(BALLET_W, BALLET_H)
                oBallet(vCnt).SetLocate(X + Width / 2 - BALLET_W / 2, Y + Height / 2 - BALLET_H / 2)
                oBallet(vCnt).SetAngle(CInt(Math.Atan2(vDY, vDX) * 180 / Math.PI), BALLET_SPD)
                Exit For
            End If
        Next
    End Sub

    Public ReadOnly Property Pos As Integer
        Get
            Return fPos
        End Get
    End Property

    Public ReadOnly Property Drop As Integer
        Get
            Return fDrop
        End Get
    End Property

    Public ReadOnly Property Out As Integer
        Get
            Return fOut
        End Get
    End Property

    Public ReadOnly Property Point As Integer
        Get
            Return fPoint
        End Get
    End Property

End Class
