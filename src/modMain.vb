' Runs a vertically scrolling shooter on DxLib: Main loads resources once, then cycles through a
' reset, the title screen and repeated calls to GameMain, one per life or stage, until the player
' quits. All state lives in module-level fields shared by these procedures, including the object
' pools for shots, enemies, bullets, items and explosions, the stage and loop counters, and
' vExitStat, which reports how each GameMain run ended. Each GameMain frame reads input, moves and
' draws every pool, runs the rectangle tests in the CheckHit functions, spawns enemies and scrolls
' the map, then presents the frame. LoadStage must run at the start of each GameMain because it
' rebuilds the background object and the tank entry table for the current stage.
Imports DxLibDLL.DX

Module modMain

    ''' <summary>
    ''' Per-loop difficulty, indexed by vLoop 1 to 3. Counter = 1 makes an enemy fire once as it is
    ''' destroyed, and PopRate divides the frame interval between enemy spawns.
    ''' </summary>
    Public Structure LoopDiffData
        Dim Counter,
            PopRate,
            AttackRate As Integer
    End Structure

    ''' <summary>
    ''' Only indices 1 to 3 are filled by Init; vLoop is capped at 3, so index 0 is never read.
    ''' </summary>
    Public aLoopDiffData(3) As LoopDiffData

    ''' <summary>
    ''' One scheduled ground enemy read from a stage file. Entried is -1 for an unused slot (the
    ''' scan sentinel), 0 for waiting and 1 once spawned; EntryY is the ScrollY at which it appears,
    ''' X and Y are offsets from the background origin, and VX and VY are passed on to
    ''' Enemy.SetType.
    ''' </summary>
    Public Structure TankLocate
        Dim Entried,
            EntryY,
            Type,
            X,
            Y,
            VX,
            VY As Integer
    End Structure

    ''' <summary>
    ''' LoadStage refills this table for every stage start, and GameMain scans it from index 0 up to
    ''' the first -1 entry.
    ''' </summary>
    Public aTankLocate(50) As TankLocate

    ''' <summary>
    ''' Neither field is assigned in this module, so they keep the Integer default of 0 unless set
    ''' elsewhere; vDevice 0 selects keyboard input.
    ''' </summary>
    Public vScreenMode,
           vDevice As Integer

    Public score,
           hiscore,
           stage,
           vExtend As Integer

    Public vHndTitle As Integer

    Public oMyHeli As MyHeli

    Public vHndMyHeli As Integer

    Public oMyBomb As Explode

    Public oBack As GameScreen

    Public vMyHeliX,
           vMyHeliY,
           vHndEnemy(6) As Integer

    Public oBoss As Boss

    Public oEnemy(50) As Enemy

    ''' <summary>
    ''' Row is the stage (1 to 4), column is a die roll 0 to 9, and the value is the enemy type
    ''' spawned. Row 0 is never filled.
    ''' </summary>
    Public aEnemyTable(4, 10) As Integer

    Public vHndBallet As Integer
    Public oBallet(500) As Ballet
    Public oShot(500) As Shot
    Public vHndShot As Integer
    Public oItem(50) As Item
    Public vHndItem,
           vBonusRate,
           vFadeStat,
           vFadeCnt,
           vFadeSpd As Integer

    Public oBomb(50) As Explode
    Public vHndBomb(10) As Integer
    Public oBigBomb(50) As BigBomb
    Public vHndBBomb(15) As Integer

    Public vHndBoss(2) As Integer

    ''' <summary>
    ''' Scroll position carried from a lost life into the next LoadStage, which uses it to pick the
    ''' restart point.
    ''' </summary>
    Public vSaveSY As Integer

    ''' <summary>
    ''' Both arrays are indexed by stage 1 to 4; index 0 stays empty.
    ''' </summary>
    Public aStageMap(4) As String
    Public aStageData(4) As String

    Public vSHndBGM As Integer

    Public vSHndShot As Integer

    Public vSHndCrash As Integer

    Public vSHndLvUp As Integer

    Public vLoop As Integer

    ''' <summary>
    ''' vExitStat is -1 to quit the program, 0 while playing, 1 when the player was destroyed and 2
    ''' when the stage was cleared. vBoss is 1 from the moment a boss is created until GameMain
    ''' ends, and it pauses scrolling and timed spawns.
    ''' </summary>
    Public vMyHelis,
           vExitStat,
           vBoss As Integer

    ''' <summary>
    ''' Init and ReadHandle must run first because every later call draws or plays through handles
    ''' they create.
    ''' </summary>
    Sub Main()

        '初期設定
        Init()

        'リソース読込
        ReadHandle()

        ' Each pass is one complete game: StandBy resets lives, score and stage, then the title
        ' waits for a start key.
        Do

            StandBy()

            'タイトル
            Title()

            If vExitStat = -1 Then

                Exit Do

            End If

            ' One GameMain call covers a single life on one stage. It returns after a death or a
            ' clear, and the loop repeats until no lives remain or quit is requested.
            Do

                'ゲーム本体
                GameMain()

            Loop Until vMyHelis <= 0 Or vExitStat = -1

            ' Stopped here because GameMain starts the music again each time it is called.
            EMStop(vSHndBGM)

        Loop Until vExitStat = -1

        GameEnd()

    End Sub

    'ゲーム初期処理
    Sub Init()

        'ウィンドウモード指定
        ChangeWindowMode(vScreenMode)

        'ウィンドウテキスト
        SetWindowText("SYUNRAI")

        'DXライブラリ
        DxLib_Init()

        ' All drawing goes to the back buffer, so nothing is shown until the frame is flipped;
        ' this also removes flicker while the loops redraw everything.
        SetDrawScreen(DX_SCREEN_BACK)

        aStageMap(1) = "area1.bmp"
        aStageMap(2) = "area2.bmp"
        aStageMap(3) = "area3.bmp"
        aStageMap(4) = "area4.bmp"

        aStageData(1) = "stage1.txt"
        aStageData(2) = "stage2.txt"
        aStageData(3) = "stage3.txt"
        aStageData(4) = "stage4.txt"

        With aLoopDiffData(1)

            .Counter = 0

            .PopRate = 1

            .AttackRate = 1

        End With

        With aLoopDiffData(2)

            .Counter = 1

            .PopRate = 2

            .AttackRate = 1

        End With

        With aLoopDiffData(3)

            .Counter = 1

            .PopRate = 2

            .AttackRate = 2

        End With

        vLoop = 1

        hiscore = 3000

    End Sub

    'イメージハンドル読込
    Sub ReadHandle()

        ' Set before any image is loaded so that the gray 0x99 pixels in every sprite below become
        ' transparent.
        SetTransColor(&H99, &H99, &H99)

        oMyHeli = New MyHeli

        oMyHeli.SetSize(MYHELI_W, MYHELI_H)

        vHndMyHeli = ELoad("Archive\myheli.bmp")

        oMyHeli.ResetLevel()

        vHndShot = ELoad("Archive\shot.bmp")

        vHndEnemy(0) = ELoad("Archive\heliA.bmp")

        vHndEnemy(1) = ELoad("Archive\heliB.bmp")

        vHndEnemy(2) = ELoad("Archive\heliC.bmp")

        vHndEnemy(3) = ELoad("Archive\tankA.bmp")

        vHndEnemy(4) = ELoad("Archive\tankB.bmp")

        vHndBallet = ELoad("Archive\ballet.bmp")

        vHndItem = ELoad("Archive\item.bmp")

        vHndBoss(0) = ELoad("Archive\boss1.bmp")

        vHndBoss(1) = ELoad("Archive\boss2.bmp")

        vHndBomb(0) = ELoad("Archive\exp1.bmp")

        vHndBomb(1) = ELoad("Archive\exp1.bmp")

        vHndBomb(2) = ELoad("Archive\exp1.bmp")

        vHndBomb(3) = ELoad("Archive\exp1.bmp")

        vHndBomb(4) = ELoad("Archive\exp1.bmp")

        vHndBomb(5) = ELoad("Archive\exp2.bmp")

        vHndBomb(6) = ELoad("Archive\exp2.bmp")

        vHndBomb(7) = ELoad("Archive\exp2.bmp")

        vHndBomb(8) = ELoad("Archive\exp2.bmp")

        vHndBomb(9) = ELoad("Archive\exp2.bmp")

        vHndBBomb(0) = ELoad("Archive\bigbomb1.bmp")

        vHndBBomb(1) = ELoad("Archive\bigbomb1.bmp")

        vHndBBomb(2) = ELoad("Archive\bigbomb1.bmp")

        vHndBBomb(3) = ELoad("Archive\bigbomb1.bmp")

        vHndBBomb(4) = ELoad("Archive\bigbomb1.bmp")

        vHndBBomb(5) = ELoad("Archive\bigbomb2.bmp")

        vHndBBomb(6) = ELoad("Archive\bigbomb2.bmp")

        vHndBBomb(7) = ELoad("Archive\bigbomb2.bmp")

        vHndBBomb(8) = ELoad("Archive\bigbomb2.bmp")

        vHndBBomb(9) = ELoad("Archive\bigbomb2.bmp")

        vHndBBomb(10) = ELoad("Archive\bigbomb3.bmp")

        vHndBBomb(11) = ELoad("Archive\bigbomb3.bmp")

        vHndBBomb(12) = ELoad("Archive\bigbomb3.bmp")

        vHndBBomb(13) = ELoad("Archive\bigbomb3.bmp")

        vHndBBomb(14) = ELoad("Archive\bigbomb3.bmp")

        vHndTitle = ELoad("Archive\title.bmp")

        vSHndBGM = EMLoad("Archive\BGM.ogg")

        vSHndShot = EMLoad("Archive\Shot.wav")

        vSHndCrash = EMLoad("Archive\bomb.wav")

        vSHndLvUp = EMLoad("Archive\powerup.wav")

    End Sub

    ''' <summary>
    ''' Resets one game's state. hiscore is left alone, so it carries from game to game within a
    ''' run.
    ''' </summary>
    Sub StandBy()

        vMyHelis = 3

        score = 0

        stage = 1

        vLoop = 1

        vExtend = EXTEND_PTS

        vSaveSY = MAP_H - SCREEN_H

        vBonusRate = 1

        ' Later stages move weight toward higher types. Stage 1 rolls type 1 or 2 at 50% each,
        ' while stage 4 gives type 1 for rolls 0 to 2, type 2 for 3 to 6 and type 3 for 7 to 9.
        aEnemyTable(1, 0) = 1

        aEnemyTable(1, 1) = 1

        aEnemyTable(1, 2) = 1

        aEnemyTable(1, 3) = 1

        aEnemyTable(1, 4) = 1

        aEnemyTable(1, 5) = 2

        aEnemyTable(1, 6) = 2

        aEnemyTable(1, 7) = 2

        aEnemyTable(1, 8) = 2

        aEnemyTable(1, 9) = 2

        aEnemyTable(2, 0) = 1

        aEnemyTable(2, 1) = 1

        aEnemyTable(2, 2) = 1

        aEnemyTable(2, 3) = 1

        aEnemyTable(2, 4) = 1

        aEnemyTable(2, 5) = 2

        aEnemyTable(2, 6) = 2

        aEnemyTable(2, 7) = 2

        aEnemyTable(2, 8) = 2

        aEnemyTable(2, 9) = 3

        aEnemyTable(3, 0) = 1

        aEnemyTable(3, 1) = 1

        aEnemyTable(3, 2) = 1

        aEnemyTable(3, 3) = 1

        aEnemyTable(3, 4) = 2

        aEnemyTable(3, 5) = 2

        aEnemyTable(3, 6) = 2

        aEnemyTable(3, 7) = 2

        aEnemyTable(3, 8) = 3

        aEnemyTable(3, 9) = 3

        aEnemyTable(4, 0) = 1

        aEnemyTable(4, 1) = 1

        aEnemyTable(4, 2) = 1

        aEnemyTable(4, 3) = 2

        aEnemyTable(4, 4) = 2

        aEnemyTable(4, 5) = 2

        aEnemyTable(4, 6) = 2

        aEnemyTable(4, 7) = 3

        aEnemyTable(4, 8) = 3

        aEnemyTable(4, 9) = 3

    End Sub

    ''' <summary>
    ''' Repeats title frames until Space starts a game, or Escape or a closed window sets vExitStat
    ''' to -1 for Main.
    ''' </summary>
    Sub Title()

        SetDrawBright(255, 255, 255)

        Do

            EClear()

            EDraw(SCREEN_X, SCREEN_Y, vHndTitle, 0)

            DispInfo()

            ' vDevice 0 reads the keyboard, and any other value reads pad 1. Escape below is
            ' always read from the keyboard.
            If vDevice = 0 Then

                If EInKey(KEY_INPUT_SPACE) = 1 Then

                    Exit Do

                End If

            Else

                If EStick2(1, KEY_INPUT_SPACE) = 1 Then

                    Exit Do

                End If

            End If

            If EInKey(KEY_INPUT_ESCAPE) = 1 Then

                vExitStat = -1

                Exit Sub

            End If

            ' DxLib returns -1 from ProcessMessage when the window has been closed or an error
            ' occurs, and this is treated like Escape.
            If ProcessMessage() = -1 Then

                vExitStat = -1

                Exit Sub

            End If

            EFlip()

        Loop

    End Sub

    'ゲーム本体
    Sub GameMain()

        ' These counters are locals, so their state (fire cooldown, spawn timer, scroll timer)
        ' restarts with every life and stage.
        Dim vKeyX,
            vKeyY,
            vReFire,
            vFrmCnt,
            vCnt,
            vCnt2,
            vLeft,
            vTop,
            vType,
            vFlg,
            vShFlg,
            vDropCnt,
            vGroupSize,
            vEXX,
            vEXY As Integer

        vReFire = 0
        ' Frames left until the next one-pixel scroll; counted down at the end of each frame.
        vShFlg = SCROLL_SPD

        ' Spawn interval in frames. A higher PopRate shortens it, so PopRate 2 spawns twice as
        ' often as PopRate 1, and the Double result is rounded into the Integer.
        vFrmCnt = AIR_ENTRY / aLoopDiffData(vLoop).PopRate

        vDropCnt = DROP_RAPID

        vFadeStat = 0

        vExitStat = 0

        ' Must come before SetLocate because oBack is created by LoadStage, and the player is
        ' placed from its bounds.
        LoadStage()

        ' Starts the player with its left edge at the horizontal midpoint of the playfield and its
        ' bottom on the playfield's bottom edge.
        oMyHeli.SetLocate(oBack.X + (oBack.Width / 2), _
                          oBack.Y + oBack.Height - oMyHeli.Height)

        SetDrawBright(255, 255, 255)

        EMPlay(vSHndBGM, 3)

        Do

            EClear()

            ' During a fade, brightness drops by vFadeSpd each frame from 255, and the run ends
            ' once it reaches 0. A speed of 5, for example, gives 51 frames.
            If vFadeStat = 1 Then

                SetDrawBright(vFadeCnt, vFadeCnt, vFadeCnt)

                vFadeCnt = vFadeCnt - vFadeSpd

                If vFadeCnt <= 0 Then

                    Exit Do

                End If

            End If

            oBack.DrawEx()

            DispInfo()

            vKeyX = 0

            vKeyY = 0

            ' Each axis takes the last pressed key, so Down overrides Up and Right overrides Left
            ' when both are held. vDevice 1 reads pad 1, and any other value gives no movement or
            ' fire.
            If vDevice = 0 Then

                If EInKey(KEY_INPUT_UP) = 1 Then

                    vKeyY = -MYHELI_SPD

                End If

                If EInKey(KEY_INPUT_DOWN) = 1 Then

                    vKeyY = MYHELI_SPD

                End If

                If EInKey(KEY_INPUT_LEFT) = 1 Then

                    vKeyX = -MYHELI_SPD

                End If

                If EInKey(KEY_INPUT_RIGHT) = 1 Then

                    vKeyX = MYHELI_SPD

                End If

                ' Fire works only when vReFire is 0. Because vReFire is reduced at the end of the
                ' same frame, a held key fires every SHOT_RAPID frames; with a value of 4, for
                ' example, that is frames 0, 4, 8 and so on.
                If EInKey(KEY_INPUT_Z) = 1 Then

                    If vReFire = 0 Then

                        vReFire = SHOT_RAPID

                        oMyHeli.Fire()

                    End If

                End If

            ElseIf vDevice = 1 Then

                If EStick2(1, KEY_INPUT_UP) = 1 Then

                    vKeyY = -MYHELI_SPD

                End If

                If EStick2(1, KEY_INPUT_DOWN) = 1 Then

                    vKeyY = MYHELI_SPD

                End If

                If EStick2(1, KEY_INPUT_LEFT) = 1 Then

                    vKeyX = -MYHELI_SPD

                End If

                If EStick2(1, KEY_INPUT_RIGHT) = 1 Then

                    vKeyX = MYHELI_SPD

                End If

                If EStick2(1, KEY_INPUT_Z) = 1 Then

                    If vReFire = 0 Then

                        vReFire = SHOT_RAPID

                        oMyHeli.Fire()

                    End If

                End If

            End If

            ' Movement is frozen once the player is hit or the stage is cleared, but firing above
            ' is still accepted.
            If vExitStat = 0 Then

                oMyHeli.MoveEx(vKeyX, vKeyY, oBack)

            End If

            ' After a hit the player sprite is replaced by its explosion. When that animation ends
            ' the fade-out starts, using FADE_SPEED_B instead of the clear fade speed.
            If vExitStat <> 1 Then

                oMyHeli.Draw(vHndMyHeli)

            Else

                If oMyBomb IsNot Nothing Then

                    oMyBomb.Draw()

                    If oMyBomb.ExplodeEnd = 1 Then

                        oMyHeli.ResetLevel()

                        oMyBomb = Nothing

                        vFadeCnt = 255

                        vFadeStat = 1

                        vFadeSpd = FADE_SPEED_B

                    End If

                End If

            End If

            ' Shots keep moving even during a fade or after a death; only the hit tests below are
            ' skipped then.
            For vCnt = 0 To SHOTS_MAX - 1

                If oShot(vCnt) IsNot Nothing Then

                    oShot(vCnt).MoveEx(oBack)

                    If oShot(vCnt).Out = 1 Then

                        oShot(vCnt) = Nothing

                    Else

                        oShot(vCnt).Draw(vHndShot)

                    End If

                End If

            Next

            If vFadeStat = 0 And vExitStat = 0 Then

                For vCnt = 0 To SHOTS_MAX - 1

                    If oShot(vCnt) IsNot Nothing Then

                        ' Returns the enemy index plus 1, so 0 can mean no hit.
                        vFlg = CheckHitShotEnemy(vCnt)

                        If vFlg > 0 Then

                            EMPlay(vSHndCrash, 1)

                            score += oEnemy(vFlg - 1).Point

                            If score > hiscore Then

                                hiscore = score

                            End If

                            ' vExtend moves up by EXTEND_PTS each time it is reached, so each
                            ' threshold awards exactly one extra life.
                            If score >= vExtend Then

                                EMPlay(vSHndLvUp, 1)

                                vMyHelis += 1

                                vExtend += EXTEND_PTS

                            End If

                            ' On difficulty loops where Counter is 1, a destroyed enemy fires once
                            ' as it dies.
                            If aLoopDiffData(vLoop).Counter = 1 Then

                                oEnemy(vFlg - 1).Fire()

                            End If

                            If oEnemy(vFlg - 1).Drop = 1 Then

                                ' Only item slot 0 is ever searched, so at most one item can be on
                                ' screen. A drop is lost while that item is still present.
                                For vCnt2 = 0 To 0

                                    If oItem(vCnt2) Is Nothing Then

                                        oItem(vCnt2) = New Item

                                        oItem(vCnt2).SetParameters(oEnemy(vFlg - 1).X, oEnemy(vFlg - 1).Y, 32, 32)

                                        Exit For

                                    End If

                                Next

                            End If

                            ' If every explosion slot is busy, the enemy still dies with no
                            ' explosion shown.
                            For vCnt2 = 0 To BOMBS_MAX - 1

                                If oBomb(vCnt2) Is Nothing Then

                                    oBomb(vCnt2) = New Explode(oEnemy(vFlg - 1).X, oEnemy(vFlg - 1).Y)

                                    Exit For

                                End If

                            Next

                            ' Both references are cleared, so later shots in this loop and
                            ' CheckHitShotEnemy skip the destroyed enemy.
                            oShot(vCnt) = Nothing

                            oEnemy(vFlg - 1) = Nothing

                        End If

                    End If

                Next

            End If

            ' Boss collisions are tested after enemy collisions, so a shot that already hit an
            ' enemy was cleared above and cannot also damage the boss.
            If vFadeStat = 0 And vExitStat = 0 Then

                For vCnt = 0 To SHOTS_MAX - 1

                    If oShot(vCnt) IsNot Nothing And oBoss IsNot Nothing Then

                        vFlg = CheckHitShotBoss(vCnt)

                        If vFlg = 1 Then

                            oShot(vCnt) = Nothing

                            oBoss.Damage()

                            ' Points, sound and the extra-life check are granted inside the search
                            ' for a free BigBomb slot, together with the explosion.
                            If oBoss.Break = 1 Then

                                For vCnt2 = 0 To BOMBS_MAX - 1

                                    If oBigBomb(vCnt2) Is Nothing Then

                                        EMPlay(vSHndCrash, 1)

                                        ' The big explosion is centered on the boss; Width / 2 is
                                        ' a Double, rounded when stored in the Integer.
                                        vEXX = oBoss.X + (oBoss.Width / 2)

                                        vEXY = oBoss.Y + (oBoss.Height / 2)

                                        oBigBomb(vCnt2) = New BigBomb(vEXX, vEXY)

                                        score += oBoss.Point

                                        If score > hiscore Then

                                            hiscore = score

                                        End If

                                        If score >= vExtend Then

                                            EMPlay(vSHndLvUp, 1)

                                            vMyHelis += 1

                                            vExtend += EXTEND_PTS

                                        End If

                                        Exit For

                                    End If

                                Next

                                ' oBoss is cleared, but vBoss stays 1 until GameMain ends, so
                                ' scrolling and timed spawns stay paused until the clear fade
                                ' finishes.
                                oBoss = Nothing

                                Exit For

                            End If

                        End If

                    End If

                Next

            End If

            ' Timed spawns stop during fades and while a boss is active.
            If vFadeStat = 0 And vBoss = 0 Then

                vFrmCnt -= 1

                If vFrmCnt <= 0 Then

                    ' Every 20th spawn is type 4. vDropCnt starts at 20, so the first comes after
                    ' 20 table spawns, and later ones after 19 because the reset value is
                    ' decremented at once. Other spawns take a type from the current stage's row.
                    If vDropCnt <= 0 Then

                        vType = 4

                        vDropCnt = DROP_RAPID

                    Else

                        vType = aEnemyTable(stage, GetRand(9))

                    End If

                    ' Types 1 and 2 arrive as three separate enemies; each takes its own free slot
                    ' and its own random column.
                    If vType = 1 Or vType = 2 Then

                        vGroupSize = 3

                    Else

                        vGroupSize = 1

                    End If

                    For vCnt2 = 1 To vGroupSize

                        For vCnt = 0 To 49

                            If oEnemy(vCnt) Is Nothing Then

                                oEnemy(vCnt) = New Enemy

                                oEnemy(vCnt).SetSize(ENEMY_W, ENEMY_H)

                                ' GetRand(n) returns 0 to n inclusive, so the left edge lands
                                ' between the playfield's left side and the last column where the
                                ' whole enemy still fits.
                                vLeft = oBack.X + GetRand(oBack.Width - oEnemy(vCnt).Width - 1)

                                ' Type 3 starts on the bottom edge of the playfield; other types
                                ' start at screen Y 0.
                                If vType = 3 Then

                                    vTop = oBack.Y + oBack.Height - ENEMY_H

                                Else

                                    vTop = 0

                                End If

                                oEnemy(vCnt).SetLocate(vLeft, vTop)

                                ' GetRand(1) gives 0 or 1 as the fourth argument, so each enemy in
                                ' a group can differ.
                                oEnemy(vCnt).SetType(oBack, 0, vType, GetRand(1), 0, 0)

                                Exit For

                            End If

                        Next

                    Next

                    ' This counts down once per spawn event, not once per enemy, so a group of
                    ' three uses up one step.
                    vDropCnt -= 1

                    vFrmCnt = AIR_ENTRY / aLoopDiffData(vLoop).PopRate

                End If

            End If

            ' Spawns stage-file ground enemies whose EntryY equals the current scroll position.
            vCnt = 0

            Do Until aTankLocate(vCnt).Entried = -1

                ' Because the map scrolls one pixel at a time, ScrollY passes each value exactly.
                ' It stays on that value for several frames, and the Entried flag keeps the entry
                ' from spawning more than once.
                If oBack.ScrollY = aTankLocate(vCnt).EntryY Then

                    ' If no enemy slot is free, Entried stays 0 and the spawn is retried on the
                    ' next frame while ScrollY still matches.
                    If aTankLocate(vCnt).Entried = 0 Then

                        For vCnt2 = 0 To 49

                            ' Table X and Y are offsets from the background's origin, and the
                            ' second SetType argument is 1, where timed spawns pass 0.
                            If oEnemy(vCnt2) Is Nothing Then

                                oEnemy(vCnt2) = New Enemy

                                oEnemy(vCnt2).SetParameters(oBack.X + aTankLocate(vCnt).X, _
                                                            oBack.Y + aTankLocate(vCnt).Y, _
                                                            ENEMY_W, ENEMY_H)

                                oEnemy(vCnt2).SetType(oBack, 1, _
                                                      aTankLocate(vCnt).Type, 0, _
                                                      aTankLocate(vCnt).VX, _
                                                      aTankLocate(vCnt).VY)

                                aTankLocate(vCnt).Entried = 1

                                Exit For

                            End If

                        Next

                    End If

                End If

                vCnt += 1

            Loop

            ' Enemies that report Out are dropped here; the others are drawn after moving.
            For vCnt = 0 To 49

                If oEnemy(vCnt) IsNot Nothing Then

                    oEnemy(vCnt).MoveEx(oBack, vShFlg)

                    If oEnemy(vCnt).Out = 1 Then

                        oEnemy(vCnt) = Nothing

                    Else

                        oEnemy(vCnt).DrawEx()

                    End If

                End If

            Next

            ' Only enemies with Pos 0 can hit the player; see CheckHitPlayerEnemy.
            If vFadeStat = 0 And vExitStat = 0 Then

                If CheckHitPlayerEnemy() = 1 Then

                    vExitStat = 1

                    EMPlay(vSHndCrash, 1)

                    oMyHeli.ResetLevel()

                    oMyBomb = New Explode(oMyHeli.X, oMyHeli.Y)

                End If

            End If

            ' The boss stops moving and is no longer drawn once the player is hit or a fade
            ' begins.
            If vFadeStat = 0 And vExitStat = 0 Then

                If oBoss IsNot Nothing Then

                    oBoss.MoveEx()

                    oBoss.DrawEx()

                End If

            End If

            If vFadeStat = 0 And vExitStat = 0 Then

                If oBoss IsNot Nothing Then

                    If CheckHitPlayerBoss() = 1 Then

                        vExitStat = 1

                        EMPlay(vSHndCrash, 1)

                        oMyHeli.ResetLevel()

                        oMyBomb = New Explode(oMyHeli.X, oMyHeli.Y)

                    End If

                End If

            End If

            ' Enemy bullets freeze and are no longer drawn during any fade, unlike shots and
            ' items.
            If vFadeStat = 0 Then

                For vCnt = 0 To BALLETS_MAX - 1

                    If oBallet(vCnt) IsNot Nothing Then

                        oBallet(vCnt).MoveEx(oBack)

                        If oBallet(vCnt).Out = 1 Then

                            oBallet(vCnt) = Nothing

                        Else

                            oBallet(vCnt).Draw(vHndBallet)

                        End If

                    End If

                Next

            End If

            If vFadeStat = 0 And vExitStat = 0 Then

                If CheckHitPlayerBallet() = 1 Then

                    vExitStat = 1

                    EMPlay(vSHndCrash, 1)

                    oMyHeli.ResetLevel()

                    oMyBomb = New Explode(oMyHeli.X, oMyHeli.Y)

                End If

            End If

            ' An item that leaves the screen resets vBonusRate to 1.
            For vCnt = 0 To ITEMS_MAX - 1

                If oItem(vCnt) IsNot Nothing Then

                    oItem(vCnt).MoveEx(oBack)

                    If oItem(vCnt).Out = 1 Then

                        vBonusRate = 1

                        oItem(vCnt) = Nothing

                    Else

                        oItem(vCnt).Draw(vHndItem)

                    End If

                End If

            Next

            ' Returns the item index plus 1, and picking up an item raises the player's level.
            If vFadeStat = 0 And vExitStat = 0 Then

                vFlg = CheckHitPlayerItem()

                If vFlg > 0 Then

                    oItem(vFlg - 1) = Nothing

                    oMyHeli.UpLevel()

                End If

            End If

            ' Small explosions are drawn until their animation reports the end, which frees the
            ' slot.
            For vCnt = 0 To BOMBS_MAX - 1

                If oBomb(vCnt) IsNot Nothing Then

                    oBomb(vCnt).Draw()

                    If oBomb(vCnt).ExplodeEnd = 1 Then

                        oBomb(vCnt) = Nothing

                    End If

                End If

            Next

            ' Reuses BOMBS_MAX as the limit for the BigBomb pool.
            For vCnt = 0 To BOMBS_MAX - 1

                If oBigBomb(vCnt) IsNot Nothing Then

                    oBigBomb(vCnt).Draw()

                    If oBigBomb(vCnt).ExplodeEnd = 1 Then

                        oBigBomb(vCnt) = Nothing

                        ' The end of a big explosion starts the slowest fade (255 frames) and
                        ' marks the stage cleared, unless the player is already down.
                        If vExitStat = 0 Then

                            vFadeStat = 1

                            vFadeSpd = FADE_SPEED_A

                            vFadeCnt = 255

                            vExitStat = 2

                        End If

                    End If

                End If

            Next

            ' The cooldown is clamped at 0 so the fire test above sees exactly 0.
            vReFire -= 1

            If vReFire <= 0 Then

                vReFire = 0

            End If

            If vFadeStat = 0 Then

                vShFlg -= 1

                ' On each scroll step, enemies with Pos 1 move down one pixel with the map, so
                ' they stay fixed to the ground as it scrolls.
                If vShFlg <= 0 And vBoss = 0 Then

                    oBack.Scroll(0, -1)

                    vShFlg = SCROLL_SPD

                    For vCnt = 0 To 49

                        If oEnemy(vCnt) IsNot Nothing Then

                            If oEnemy(vCnt).Pos = 1 Then

                                oEnemy(vCnt).Move(0, 1)

                            End If

                        End If

                    Next

                End If

                ' Stages 1 and 3 are cleared by scrolling to the top of the map. Stages 2 and 4
                ' instead spawn a boss at ScrollY 320, and killing it clears the stage.
                If stage = 1 Or stage = 3 Then

                    If oBack.ScrollY <= 0 And vExitStat = 0 Then

                        vFadeStat = 1

                        vFadeCnt = 255

                        vFadeSpd = FADE_SPEED_A

                        vExitStat = 2

                    End If

                Else

                    If oBack.ScrollY <= 320 And vBoss = 0 Then

                        vBoss = 1

                        oBoss = New Boss

                        ' The boss's left edge starts at the playfield's horizontal midpoint and
                        ' at screen Y 0.
                        oBoss.SetLocate(oBack.X + (oBack.Width / 2), 0)

                        If stage = 2 Then

                            oBoss.SetSize(94, 104)

                            oBoss.SetType(oBack, 1)

                        ElseIf stage = 4 Then

                            oBoss.SetSize(94, 104)

                            oBoss.SetType(oBack, 2)

                        End If

                    End If

                End If

            End If

            ' The frame is presented before the quit checks, so the last frame is still shown when
            ' leaving.
            EFlip()

            If EInKey(KEY_INPUT_ESCAPE) = 1 Then

                vExitStat = -1

                Exit Do

            End If

            If ProcessMessage() = -1 Then

                vExitStat = -1

                Exit Do

            End If

            ' Paces the loop at a fixed wait per frame. Every timer in this procedure counts
            ' frames, so changing the wait changes game speed.
            EWait(17)

        Loop

        ' Cleared here because the boss flag outlives the boss object and would otherwise block
        ' spawns and scrolling in the next run.
        vBoss = 0

        ClearObject()

        If vExitStat = 1 Then

            vMyHelis -= 1

            ' Keeps the scroll reached at death. LoadStage restarts from the map's halfway point
            ' when this is at or above it, and otherwise from the bottom.
            vSaveSY = oBack.ScrollY

            vBonusRate = 1

        ElseIf vExitStat = 2 Then

            ' A clear resets the restart point to the bottom of the next map.
            stage = stage + 1

            vSaveSY = MAP_H - SCREEN_H

            ' After stage 4 play wraps to stage 1 on the next difficulty loop, which stops at loop
            ' 3.
            If stage > 4 Then

                vLoop = vLoop + 1

                If vLoop > 3 Then

                    vLoop = 3

                End If

                stage = 1

            End If

        End If

    End Sub

    'ゲーム終了処理
    Sub GameEnd()

        ' Shuts down DxLib and releases what it holds.
        DxLib_End()

    End Sub

    '衝突判定／ショット-敵
    Function CheckHitShotEnemy(ByVal pId As Integer) As Integer

        ' Returns the first enemy whose rectangle overlaps shot pId, as index plus 1, or 0 when
        ' none does (the default return value).
        Dim vLeft1,
            vTop1,
            vWidth1,
            vHeight1,
            vLeft2,
            vTop2,
            vWidth2,
            vHeight2,
            vCnt As Integer

        ' The caller guarantees oShot(pId) is not Nothing.
        With oShot(pId)

            vLeft1 = .X

            vTop1 = .Y

            vWidth1 = .Width

            vHeight1 = .Height

        End With

        For vCnt = 0 To 50

            If oEnemy(vCnt) IsNot Nothing Then

                With oEnemy(vCnt)

                    vLeft2 = .X

                    vTop2 = .Y

                    vWidth2 = .Width

                    vHeight2 = .Height

                End With

                CheckHitShotEnemy = 0

                ' Boxes with the same left or top edge overlap on that axis; boxes that only touch
                ' do not. For example, shot X 100 and enemy X 100 give a hit.
                If ((vLeft1 >= vLeft2 And vLeft1 < vLeft2 + vWidth2) Or _
                   (vLeft2 > vLeft1 And vLeft2 < vLeft1 + vWidth1)) And _
                   ((vTop1 >= vTop2 And vTop1 < vTop2 + vHeight2) Or _
                   (vTop2 > vTop1 And vTop2 < vTop1 + vHeight1)) Then

                    CheckHitShotEnemy = vCnt + 1

                    Exit Function

                End If

            End If

        Next

    End Function

    '衝突判定／ショットーボス
    Function CheckHitShotBoss(ByVal pId As Integer) As Integer

        ' Returns 1 when shot pId overlaps the boss and 0 otherwise, including when there is no
        ' boss.
        Dim vLeft1,
            vTop1,
            vWidth1,
            vHeight1,
            vLeft2,
            vTop2,
            vWidth2,
            vHeight2 As Integer

        With oShot(pId)

            vLeft1 = .X

            vTop1 = .Y

            vWidth1 = .Width

            vHeight1 = .Height

        End With

        If oBoss IsNot Nothing Then

            With oBoss

                vLeft2 = .X

                vTop2 = .Y

                vWidth2 = .Width

                vHeight2 = .Height

            End With

            CheckHitShotBoss = 0

            If ((vLeft1 >= vLeft2 And vLeft1 < vLeft2 + vWidth2) Or _
                  (vLeft2 > vLeft1 And vLeft2 < vLeft1 + vWidth1)) And _
                  ((vTop1 >= vTop2 And vTop1 < vTop2 + vHeight2) Or _
                  (vTop2 > vTop1 And vTop2 < vTop1 + vHeight1)) Then

                CheckHitShotBoss = 1

                Exit Function

            End If

        End If

    End Function

    ''' <summary>
    ''' Returns 1 when the player overlaps any enemy with Pos 0, and 0 otherwise.
    ''' </summary>
    Function CheckHitPlayerEnemy() As Integer

        Dim vLeft1,
            vTop1,
            vWidth1,
            vHeight1,
            vLeft2,
            vTop2,
            vWidth2,
            vHeight2,
            vCnt As Integer

        With oMyHeli

            vLeft1 = .X

            vTop1 = .Y

            vWidth1 = .Width

            vHeight1 = .Height

        End With

        For vCnt = 0 To 50

            If oEnemy(vCnt) IsNot Nothing Then

                ' Enemies with Pos other than 0 never collide with the player.
                If oEnemy(vCnt).Pos = 0 Then

                    With oEnemy(vCnt)

                        vLeft2 = .X

                        vTop2 = .Y

                        vWidth2 = .Width

                        vHeight2 = .Height

                    End With

                    CheckHitPlayerEnemy = 0

                    If ((vLeft1 >= vLeft2 And vLeft1 < vLeft2 + vWidth2) Or _
                       (vLeft2 > vLeft1 And vLeft2 < vLeft1 + vWidth1)) And _
                       ((vTop1 >= vTop2 And vTop1 < vTop2 + vHeight2) Or _
                       (vTop2 > vTop1 And vTop2 < vTop1 + vHeight1)) Then

                        CheckHitPlayerEnemy = 1

                        Exit Function

                    End If

                End If

            End If

        Next

    End Function

    ''' <summary>
    ''' Returns 1 when the player and the boss rectangles overlap.
    ''' </summary>
    Function CheckHitPlayerBoss() As Integer

        Dim vLeft1,
            vTop1,
            vWidth1,
            vHeight1,
            vLeft2,
            vTop2,
            vWidth2,
            vHeight2 As Integer

        With oMyHeli

            vLeft1 = .X

            vTop1 = .Y

            vWidth1 = .Width

            vHeight1 = .Height

        End With

        If oBoss IsNot Nothing Then

            With oBoss

                vLeft2 = .X

                vTop2 = .Y

                vWidth2 = .Width

                vHeight2 = .Height

            End With

            CheckHitPlayerBoss = 0

            If ((vLeft1 >= vLeft2 And vLeft1 < vLeft2 + vWidth2) Or _
                  (vLeft2 > vLeft1 And vLeft2 < vLeft1 + vWidth1)) And _
                  ((vTop1 >= vTop2 And vTop1 < vTop2 + vHeight2) Or _
                  (vTop2 > vTop1 And vTop2 < vTop1 + vHeight1)) Then

                CheckHitPlayerBoss = 1

                Exit Function

            End If

        End If

    End Function

    ''' <summary>
    ''' Returns 1 on the first enemy bullet overlapping the player.
    ''' </summary>
    Function CheckHitPlayerBallet() As Integer

        Dim vLeft1,
            vTop1,
            vWidth1,
            vHeight1,
            vLeft2,
            vTop2,
            vWidth2,
            vHeight2,
            vCnt As Integer

        With oMyHeli

            vLeft1 = .X

            vTop1 = .Y

            vWidth1 = .Width

            vHeight1 = .Height

        End With

        For vCnt = 0 To BALLETS_MAX - 1

            If oBallet(vCnt) IsNot Nothing Then

                With oBallet(vCnt)

                    vLeft2 = .X

                    vTop2 = .Y

                    vWidth2 = .Width

                    vHeight2 = .Height

                End With

                CheckHitPlayerBallet = 0

                ' Right and bottom edges are exclusive. A player at X 40 with width 32 covers 40
                ' to 71, so a bullet starting at X 72 misses.
                If ((vLeft1 >= vLeft2 And vLeft1 < vLeft2 + vWidth2) Or _
                   (vLeft2 > vLeft1 And vLeft2 < vLeft1 + vWidth1)) And _
                   ((vTop1 >= vTop2 And vTop1 < vTop2 + vHeight2) Or _
                   (vTop2 > vTop1 And vTop2 < vTop1 + vHeight1)) Then

                    CheckHitPlayerBallet = 1

                    Exit Function

                End If

            End If

        Next

    End Function

    '衝突判定／自機-アイテム
    Function CheckHitPlayerItem() As Integer

        ' Returns the index plus 1 of the first item the player touches, or 0.
        Dim vLeft1,
            vTop1,
            vWidth1,
            vHeight1,
            vLeft2,
            vTop2,
            vWidth2,
            vHeight2,
            vCnt As Integer

        With oMyHeli

            vLeft1 = .X

            vTop1 = .Y

            vWidth1 = .Width

            vHeight1 = .Height

        End With

        For vCnt = 0 To 50

            If oItem(vCnt) IsNot Nothing Then

                With oItem(vCnt)

                    vLeft2 = .X

                    vTop2 = .Y

                    vWidth2 = .Width

                    vHeight2 = .Height

                End With

                CheckHitPlayerItem = 0

                If ((vLeft1 >= vLeft2 And vLeft1 < vLeft2 + vWidth2) Or _
                   (vLeft2 > vLeft1 And vLeft2 < vLeft1 + vWidth1)) And _
                   ((vTop1 >= vTop2 And vTop1 < vTop2 + vHeight2) Or _
                   (vTop2 > vTop1 And vTop2 < vTop1 + vHeight1)) Then

                    CheckHitPlayerItem = vCnt + 1

                    Exit Function

                End If

            End If

        Next

    End Function

    '全オブジェクト初期化
    Sub ClearObject()

        ' Empties every per-run pool so the next GameMain starts clean. The BigBomb pool is not
        ' cleared here.
        Dim vCnt As Integer

        ' oBoss must be cleared along with vBoss, or the next run would draw and test a boss left
        ' over from this one.
        oBoss = Nothing

        For vCnt = 0 To SHOTS_MAX - 1

            oShot(vCnt) = Nothing

        Next

        For vCnt = 0 To 49

            oEnemy(vCnt) = Nothing

        Next

        For vCnt = 0 To BALLETS_MAX - 1

            oBallet(vCnt) = Nothing

        Next

        For vCnt = 0 To BOMBS_MAX - 1

            oBomb(vCnt) = Nothing

        Next

        For vCnt = 0 To ITEMS_MAX - 1

            oItem(vCnt) = Nothing

        Next

    End Sub

    '地形マップ読込
    Sub LoadStage()

        ' Builds oBack for the current stage and loads its ground-enemy schedule into aTankLocate.
        Dim vHndMap,
            vCnt As Integer

        Dim vStrData(6) As String

        ' stage indexes the file-name arrays, so it must be 1 to 4 here.
        vHndMap = ELoad("Archive\" & aStageMap(stage))

        ' The background's scroll limits are 0 and MAP_H - SCREEN_H. ScrollY 0 is the top of the
        ' map, and play scrolls toward it.
        oBack = New GameScreen(vHndMap, SCREEN_X, SCREEN_Y, SCREEN_W, SCREEN_H, 0, MAP_H - SCREEN_H)

        ' Checkpoint: a life lost at or past the map's halfway point resumes from halfway, and
        ' otherwise play restarts from the bottom.
        If vSaveSY <= (MAP_H / 2) Then

            oBack.ScrollY = (MAP_H / 2)

        Else

            oBack.ScrollY = MAP_H - oBack.Height

        End If

        ' Marks every slot as unused first, so the scan in GameMain stops just after the last row
        ' read from the file.
        For vCnt = 0 To 50

            aTankLocate(vCnt).Entried = -1

        Next

        ' Stage files are read from the executable's folder in Shift_JIS.
        Dim vFile As String = System.Windows.Forms.Application.StartupPath & "\" & aStageData(stage)

        Dim vSr As New System.IO.StreamReader(vFile, System.Text.Encoding.GetEncoding("shift_jis"))

        vCnt = 0

        Do Until vSr.EndOfStream

            ' Each line is six comma-separated fields: EntryY, Type, X, Y, VX, VY. A line with
            ' fewer fields fails when a missing index is read.
            vStrData = vSr.ReadLine().Split(","c)

            With aTankLocate(vCnt)

                .Entried = 0

                ' Val reads the leading number and gives 0 for text that does not start with one;
                ' the Double result is rounded into the Integer field.
                .EntryY = Val(vStrData(0))

                .Type = Val(vStrData(1))

                .X = Val(vStrData(2))

                .Y = Val(vStrData(3))

                .VX = Val(vStrData(4))

                .VY = Val(vStrData(5))

            End With

            vCnt += 1

        Loop

        ' The reader is closed only on normal completion; an exception while reading leaves it
        ' open.
        vSr.Close()

    End Sub

    '情報表示
    Sub DispInfo()

        ' Draws the heads-up text at fixed positions in red labels and white values. It is called
        ' from both the title and game loops.
        Dim vCol1,
            vCol2 As Long

        vCol1 = GetColor(255, 0, 0)

        vCol2 = GetColor(255, 255, 255)

        EWrite(5, 5, "STAGE", vCol1)

        ' Str adds a leading space to numbers that are not negative, so the values are indented by
        ' one character.
        EWrite(5, 25, Str(stage), vCol2)

        EWrite(5, 65, "HI-SC", vCol1)

        EWrite(5, 85, Str(hiscore), vCol2)

        EWrite(5, 125, "SCORE", vCol1)

        EWrite(5, 145, Str(score), vCol2)

        EWrite(5, 185, "PLAYER", vCol1)

        EWrite(5, 205, Str(vMyHelis), vCol2)

    End Sub

End Module
