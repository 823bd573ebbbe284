''' <summary>
''' A Shot moves by a fixed velocity on each MoveEx call and reports through Out when it crosses any
''' edge of the GameScreen. SetAngle must be called first, since fVX and fVY stay 0 until then.
''' </summary>
Public Class Shot
    Inherits Chara

    Private fVX As Integer
    Private fVY As Integer
    Private fAngle As Integer
    Private fOut As Integer

    Private Const SHOT_SPEED As Integer = 8

    Public Sub MoveEx(ByVal pGs As GameScreen)

        Move(fVX, fVY)
        ' fOut is cleared on each call, so Out reflects only the latest position. An edge that is
        ' even partly past the screen sets it to 1.
        fOut = 0
        If X < pGs.X Then
            fOut = 1
        End If
        If X + Width > pGs.X + pGs.Width Then
            fOut = 1
        End If
        If Y < pGs.Y Then
            fOut = 1
        End If
        If Y + Height > pGs.Y + pGs.Height Then
            fOut = 1
        End If

    End Sub

    ''' <summary>
    ''' pSpeed defaults to SHOT_SPEED and scales the velocity before rounding.
    ''' </summary>
    Public Sub SetAngle(pAngle As Integer, Optional pSpeed As Integer = SHOT_SPEED)
        fAngle = pAngle
        Dim vRad As Double = Radian(fAngle)
        ' CInt rounds, so 250 gives fVX -3, fVY -8, and 270 gives 0 and -8.
        fVX = CInt(Math.Cos(vRad) * pSpeed)
        fVY = CInt(Math.Sin(vRad) * pSpeed)
    End Sub

    Public ReadOnly Property Out As Integer
        Get
            Return fOut
        End Get
    End Property

End Class
