''' <summary>
''' The boss of stages 2 and 4: an air Enemy that moves from side to side within the view given to
''' SetType, fires at its own rate and breaks after its hits.
''' </summary>
Public Class Boss
    Inherits Enemy

    Private fGs As GameScreen
    Private fLife As Integer
    Private fBreak As Integer

    ''' <summary>
    ''' Type 1 is the stage 2 boss; type 2, on stage 4, fires faster, takes twice the hits and
    ''' scores twice as much.
    ''' </summary>
    Public Overloads Sub SetType(pGs As GameScreen, pType As Integer)
        fGs = pGs
        fHnd = vHndBoss(pType - 1)
        fVX = AIR_SPD
        fPoint = 5000 * pType
        fLife = 40 * pType
        If pType = 1 Then
            SetRapid(ENEMY_RAPID_BOSS1)
        Else
            SetRapid(ENEMY_RAPID_BOSS2)
        End If
    End Sub

    Public Overloads Sub MoveEx()
        ' Turns before a step would take it past either side of the view.
        If X + fVX < fGs.X Or X + fVX + Width > fGs.X + fGs.Width Then
            fVX = -fVX
        End If
        MyBase.MoveEx(fGs, 0)
    End Sub

    Public Sub Damage()
        fLife -= 1
        If fLife <= 0 Then
            fBreak = 1
        End If
    End Sub

    Public ReadOnly Property Break As Integer
        Get
            Return fBreak
        End Get
    End Property

End Class
