''' <summary>
''' Checks the player's side of play: the helicopter's moves and shots, hits on enemies and on the
''' helicopter, items, the bonus rate and extra lives. The test that calls Open again lets GameMain
''' run until the helicopter is lost, then closes the window in Finally. Sounds are checked through
''' the lines the stub prints to the captured output.
''' </summary>
Public Class PlayTests
    Inherits GameTest

    <Fact>
    Public Sub HeliStaysInPlayAreaAndFiresByLevel()
        LoadStage()
        oMyHeli.SetLocate(oBack.X, oBack.Y + oBack.Height - oMyHeli.Height)
        ' The helicopter starts in the bottom-left corner and moves left and down by a full step.
        ' The asserts expect it to stay clamped in that corner.
        oMyHeli.MoveEx(-MYHELI_SPD, MYHELI_SPD, oBack)
        Assert.Equal(oBack.X, oMyHeli.X)
        Assert.Equal(oBack.Y + oBack.Height - oMyHeli.Height, oMyHeli.Y)

        oMyHeli.Fire()
        Assert.Equal(1, Used(oShot))
        ' The first shot is still in its slot, so level 2 adds three more for a count of 4. The
        ' sound path keeps its backslash because the stub prints the file name as given.
        oMyHeli.UpLevel()
        oMyHeli.Fire()
        Assert.Equal(4, Used(oShot))
        Assert.Contains("play Archive\Shot.wav", fOut.ToString())
    End Sub

    <Fact>
    Public Sub ShotDestroysEnemyForPointsAndExtraLife()
        ' The air type 1 enemy is worth 100, so the overlapping shot lifts the score from 4950 to
        ' 5050. That crosses 5000 for a fourth life, and the next extend mark is expected at
        ' 10000.
        score = 4950
        oEnemy(0) = New Enemy
        oEnemy(0).SetParameters(200, 100, 32, 32)
        oEnemy(0).SetType(oBack, 0, 1, 0, 0, 0)
        oShot(0) = New Shot
        oShot(0).SetParameters(205, 120, 15, 32)
        oShot(0).SetAngle(270)

        GameMain()

        Assert.Equal(5050, score)
        Assert.Equal(5050, hiscore)
        Assert.Equal(4, vMyHelis)
        Assert.Equal(10000, vExtend)
        Assert.Contains("loop Archive\BGM.ogg", fOut.ToString())
        Assert.Contains("play Archive\bomb.wav", fOut.ToString())
    End Sub

    <Fact>
    Public Sub BulletOnHeliCostsLifeAndSetsRestartPoint()
        Open()
        Try
            oMyHeli.UpLevel()
            vBonusRate = 4
            ' The bullet is placed on the helicopter. The asserts expect one life lost, exit
            ' status 1, the current scroll saved as the restart point, the rate back to 1 and the
            ' shot level back to one shot.
            oBallet(0) = New Ballet
            oBallet(0).SetParameters(330, 450, BALLET_W, BALLET_H)
            GameMain()
        Finally
            ' GameEnd in Finally closes the reopened window even if GameMain throws, so later
            ' tests start with it closed.
            GameEnd()
        End Try

        Assert.Equal(1, vExitStat)
        Assert.Equal(2, vMyHelis)
        Assert.Equal(oBack.ScrollY, vSaveSY)
        Assert.InRange(vSaveSY, 2100, 2207)
        Assert.Equal(1, vBonusRate)
        oMyHeli.Fire()
        Assert.Equal(1, Used(oShot))
    End Sub

    <Fact>
    Public Sub ItemPickUpRaisesLevelThenPaysDoublingBonus()
        ' The first pick-up raises the level (three shots at level 2) and pays nothing. The second
        ' pays 100 at rate 1 and doubles the rate to 2.
        For vCnt As Integer = 1 To 2
            oItem(0) = New Item
            oItem(0).SetParameters(325, 440, 32, 32)
            GameMain()
        Next

        Assert.Equal(100, score)
        Assert.Equal(2, vBonusRate)
        oMyHeli.Fire()
        Assert.Equal(3, Used(oShot))
        Assert.Contains("play Archive\powerup.wav", fOut.ToString())
    End Sub

    <Fact>
    Public Sub BonusRateStopsAt256AndLostItemResetsIt()
        oMyHeli.UpLevel()
        ' At rate 256 a pick-up at a raised level pays 100 * 256 = 25600, and the rate stays 256.
        ' The score reaches 30500, yet only one extra life is expected, with the mark moved to
        ' 10000.
        vBonusRate = 256
        score = 4900
        oMyHeli.UpLevel()
        Assert.Equal(4900 + 25600, score)
        Assert.Equal(256, vBonusRate)
        Assert.Equal(4, vMyHelis)
        Assert.Equal(10000, vExtend)

        oItem(0) = New Item
        ' An item placed low, at Y 460, is expected to be lost in the frame, and losing it resets
        ' the rate to 1.
        oItem(0).SetParameters(200, 460, 32, 32)
        GameMain()
        Assert.Equal(1, vBonusRate)
    End Sub

    <Fact>
    Public Sub HitTestsNeedOverlapAndSeeEveryBulletSlot()
        oShot(0) = New Shot
        oShot(0).SetParameters(100, 100, 15, 32)
        oEnemy(3) = New Enemy
        oEnemy(3).SetParameters(100, 110, 32, 32)
        ' The shot (X 100 to 115) and enemy slot 3 overlap, and the result is the slot number plus
        ' 1. Moving the enemy to X 115 leaves the edges only touching, which gives 0.
        Assert.Equal(4, CheckHitShotEnemy(0))
        oEnemy(3).SetLocate(115, 110)
        Assert.Equal(0, CheckHitShotEnemy(0))

        oMyHeli.SetLocate(300, 300)
        oEnemy(3).SetLocate(310, 310)
        ' A ground enemy on the helicopter gives no hit, while a bullet in slot 60 does, so the
        ' check reaches that high slot.
        oEnemy(3).SetType(oBack, 1, 1, 0, 0, 0)
        Assert.Equal(0, CheckHitPlayerEnemy())
        oBallet(60) = New Ballet
        oBallet(60).SetParameters(310, 310, BALLET_W, BALLET_H)
        Assert.Equal(1, CheckHitPlayerBallet())
    End Sub

End Class
