''' <summary>
''' Checks enemies, the boss and explosions by calling their MoveEx, Damage and Draw directly, with
''' oBack as the view and oMyHeli as the target. The asserts read positions, the Out and Drop flags
''' and how many oBallet slots are filled. The expected numbers follow the step, fire and hit rules
''' in Enemy, Boss and Explode.
''' </summary>
Public Class CharaTests
    Inherits GameTest

    ''' <summary>
    ''' Builds an air enemy (Pos 0), 32 pixels square, at (300, 100). pVX and pVY are passed as 0
    ''' because air enemies take their speed from the type.
    ''' </summary>
    Private Function Air(pType As Integer, pDir As Integer) As Enemy
        Dim vEnemy As New Enemy
        vEnemy.SetParameters(300, 100, 32, 32)
        vEnemy.SetType(oBack, 0, pType, pDir, 0, 0)
        Return vEnemy
    End Function

    <Fact>
    Public Sub AirEnemiesMoveByType()
        LoadStage()
        Dim vEnemies() As Enemy = {Air(1, 0), Air(2, 0), Air(2, 1), Air(3, 0), Air(4, 0)}
        For Each vEnemy As Enemy In vEnemies
            ' Flag 3 does not matter for air enemies, which move on every frame. The expected
            ' numbers need AIR_SPD to be 3: type 1 moves down to Y 103, type 2 moves to X 297 or
            ' 303 by pDir, and type 3 moves up to Y 97. Type 4 moves like type 1 but is the only
            ' one with Drop 1.
            vEnemy.MoveEx(oBack, 3)
        Next
        Assert.Equal({300, 297, 303, 300, 300}, vEnemies.Select(Function(e) e.X))
        Assert.Equal({103, 103, 103, 97, 103}, vEnemies.Select(Function(e) e.Y))
        Assert.Equal({0, 0, 0, 0, 1}, vEnemies.Select(Function(e) e.Drop))
    End Sub

    <Fact>
    Public Sub EnemiesFireAimedBulletsAtLoopRate()
        LoadStage()
        ' vLoop is set before SetType because SetRapid reads the loop's AttackRate only there. A
        ' bullet on call ENEMY_RAPID_SLOW \ 2 expects loop 3 to halve the interval.
        vLoop = 3
        oMyHeli.SetLocate(300, 400)
        Dim vTank As New Enemy
        vTank.SetParameters(300, 0, 32, 32)
        vTank.SetType(oBack, 1, 1, 0, 0, 0)
        ' The counter starts at the interval and fires when it reaches 0, so there is no bullet
        ' until the last call. Flag 2 is not a scroll frame, so the tank stays where it is.
        For vCnt As Integer = 1 To ENEMY_RAPID_SLOW \ 2 - 1
            vTank.MoveEx(oBack, 2)
        Next
        Assert.Equal(0, Used(oBallet))
        vTank.MoveEx(oBack, 2)
        Assert.Equal(1, Used(oBallet))

        oBallet(0).MoveEx(oBack)
        Assert.Equal(300 + 16 - BALLET_W / 2, oBallet(0).X)
        Assert.Equal(16 - BALLET_H / 2 + BALLET_SPD, oBallet(0).Y)
    End Sub

    <Fact>
    Public Sub GroundEnemyStepsWithScrollAndLeavesAtViewEdge()
        LoadStage()
        Dim vTank As New Enemy
        vTank.SetParameters(300, 440, 32, 32)
        ' This is a type 2 ground tank with pVX 1. Flag 2 leaves X at 300, and flag 1, a scroll
        ' frame, steps it to 301.
        vTank.SetType(oBack, 1, 2, 0, 1, 0)
        vTank.MoveEx(oBack, 2)
        Assert.Equal(300, vTank.X)
        vTank.MoveEx(oBack, 1)
        Assert.Equal(301, vTank.X)

        ' Y goes from 440 to 448, which puts the bottom edge at 480, and Out stays 0. One more
        ' pixel puts the edge at 481, past the view's bottom, and Out turns 1.
        vTank.Move(0, 8)
        vTank.MoveEx(oBack, 2)
        Assert.Equal(0, vTank.Out)
        vTank.Move(0, 1)
        vTank.MoveEx(oBack, 2)
        Assert.Equal(1, vTank.Out)
    End Sub

    <Fact>
    Public Sub BossStaysInViewFiresAndBreaksAfterItsHits()
        LoadStage()
        oBoss = New Boss
        oBoss.SetLocate(oBack.X + (oBack.Width / 2), 0)
        oBoss.SetSize(94, 104)
        oBoss.SetType(oBack, 1)
        ' Each call turns the boss before it would cross a side, so X stays in range. The expected
        ' two bullets hold when the loop's AttackRate leaves ENEMY_RAPID_BOSS1 undivided, since it
        ' then fires on calls ENEMY_RAPID_BOSS1 and 2 * ENEMY_RAPID_BOSS1.
        For vCnt As Integer = 1 To 2 * ENEMY_RAPID_BOSS1
            oBoss.MoveEx()
            Assert.InRange(oBoss.X, oBack.X, oBack.X + oBack.Width - oBoss.Width)
        Next
        Assert.Equal(2, Used(oBallet))

        ' Type 1 takes 40 hits: after 39 Break is still 0, and the fortieth sets it to 1.
        For vCnt As Integer = 1 To 39
            oBoss.Damage()
        Next
        Assert.Equal(0, oBoss.Break)
        oBoss.Damage()
        Assert.Equal(1, oBoss.Break)
    End Sub

    <Fact>
    Public Sub ExplosionsEndAfterTheirLastPicture()
        Dim vBombs() As Explode = {New Explode(0, 0), New BigBomb(100, 100)}
        Dim vPictures() As Integer = {10, 15}
        For vKind As Integer = 0 To 1
            ' Each Draw counts one frame. Explode's 10 pictures end on call 10 * BOMB_SPD and
            ' BigBomb's 15 on call 15 * BOMB_SPD, not one call earlier.
            For vCnt As Integer = 1 To vPictures(vKind) * BOMB_SPD - 1
                vBombs(vKind).Draw()
            Next
            Assert.Equal(0, vBombs(vKind).ExplodeEnd)
            vBombs(vKind).Draw()
            Assert.Equal(1, vBombs(vKind).ExplodeEnd)
        Next
    End Sub

End Class
