''' <summary>
''' Holds shared tuning constants: screen and map geometry, pool sizes for shots, ballets, bombs,
''' air enemies and items, speeds, rapid values, fade speeds, and the score step for extends. MyHeli
''' uses SHOTS_MAX as the size of its oShot pool and EXTEND_PTS to advance vExtend.
''' </summary>
Friend Module modConst

    'Screen, Map
    Public Const MAP_W As Integer = 320
    Public Const MAP_H As Integer = 2688
    ''' <summary>
    ''' SCREEN_X and SCREEN_W place the play area between x 160 and 480, and its width equals MAP_W.
    ''' </summary>
    Public Const SCREEN_X As Integer = 160
    Public Const SCREEN_Y As Integer = 0
    Public Const SCREEN_W As Integer = 320
    Public Const SCREEN_H As Integer = 480

    'MyHeli
    Public Const MYHELI_W As Integer = 32
    Public Const MYHELI_H As Integer = 32
    Public Const MYHELI_SPD As Integer = 4

    'Shots
    Public Const SHOTS_MAX As Integer = 50
    Public Const SHOT_RAPID As Integer = 15

    'Ballets
    Public Const BALLETS_MAX As Integer = 500
    Public Const BALLET_SPD As Integer = 4
    Public Const BALLET_W As Integer = 12
    Public Const BALLET_H As Integer = 12

    'Bombs
    Public Const BOMBS_MAX As Integer = 50

    'Scroll
    Public Const SCROLL_SPD As Integer = 3

    'Enemy
    Public Const ENEMY_W As Integer = 32
    Public Const ENEMY_H As Integer = 32

    'Air
    Public Const AIR_MAX = 50
    Public Const AIR_SPD As Integer = 3
    Public Const AIR_ENTRY As Integer = 100

    'Enemy Rapid
    Public Const DROP_RAPID As Integer = 20
    Public Const ENEMY_RAPID_AIR As Integer = 60
    Public Const ENEMY_RAPID_SLOW As Integer = 60
    Public Const ENEMY_RAPID_FAST As Integer = 20
    Public Const ENEMY_RAPID_BOSS1 As Integer = 100
    Public Const ENEMY_RAPID_BOSS2 As Integer = 40

    Public Const BOMB_SPD As Integer = 5

    'Item
    Public Const ITEMS_MAX As Integer = 50

    Public Const FADE_SPEED_A = 1
    Public Const FADE_SPEED_B = 5

    ''' <summary>
    ''' Each extend in UpLevel moves vExtend forward by this amount, so a threshold of 5000 becomes
    ''' 10000.
    ''' </summary>
    Public Const EXTEND_PTS As Integer = 5000

End Module
