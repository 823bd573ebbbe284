''' <summary>
''' Checks stage loading, the clear of the stage 4 boss and the reset for a new game, all through
''' the shared game state. The boss test reopens the window so GameMain runs until the stage ends.
''' </summary>
Public Class StageTests
    Inherits GameTest

    <Fact>
    Public Sub LoadStageReadsGroundEnemiesAndRestartPoint()
        ' With no restart point the view starts at the map's bottom, MAP_H - SCREEN_H. Record 0 is
        ' read as type 1 at X 40, entering at Y 2100, while record 9 holds -1.
        LoadStage()
        Assert.Equal(MAP_H - SCREEN_H, oBack.ScrollY)
        With aTankLocate(0)
            Assert.Equal(0, .Entried)
            Assert.Equal(2100, .EntryY)
            Assert.Equal(1, .Type)
            Assert.Equal(40, .X)
        End With
        Assert.Equal(-1, aTankLocate(9).Entried)

        ' A saved restart point replaces the bottom as the starting scroll.
        vSaveSY = MAP_H / 2
        LoadStage()
        Assert.Equal(MAP_H / 2, oBack.ScrollY)
    End Sub

    <Theory>
    <InlineData(1, 2)>
    <InlineData(3, 3)>
    Public Sub BrokenBossScoresAndClearsStage4ToNextLoop(pLoop As Integer, pNextLoop As Integer)
        Open()
        Try
            vLoop = pLoop
            stage = 4
            vBoss = 1
            LoadStage()
            oBoss = New Boss
            oBoss.SetLocate(oBack.X + (oBack.Width / 2), 0)
            oBoss.SetSize(94, 104)
            oBoss.SetType(oBack, 2)
            ' Type 2 takes 80 hits, so 79 leave one, and the shot over the boss's centre gives the
            ' last. The score of 10000 is type 2's 5000 * 2.
            For vCnt As Integer = 1 To 79
                oBoss.Damage()
            Next
            oShot(0) = New Shot
            oShot(0).SetParameters(330, 60, 15, 32)
            GameMain()
        Finally
            GameEnd()
        End Try

        ' The stage 4 clear is expected to return to stage 1 and the next loop, stopping at loop
        ' 3, and to reset the restart point to the map's bottom.
        Assert.Equal(2, vExitStat)
        Assert.Equal(10000, score)
        Assert.Equal(1, stage)
        Assert.Equal(pNextLoop, vLoop)
        Assert.Equal(MAP_H - SCREEN_H, vSaveSY)
    End Sub

    <Fact>
    Public Sub StandByKeepsHiScoreAndResetsGame()
        score = 7000
        hiscore = 7000
        vMyHelis = 0
        stage = 3
        ' StandBy keeps the high score but resets the score to 0, the lives to 3 and the stage to
        ' 1.
        StandBy()
        Assert.Equal(7000, hiscore)
        Assert.Equal(0, score)
        Assert.Equal(3, vMyHelis)
        Assert.Equal(1, stage)
    End Sub

End Class
