''' <summary>
''' On each MoveEx call it calls the inherited Move(0, 1), then sets Out to 1 once any edge lies
''' outside the GameScreen rectangle. Nothing in Item ever sets Out back to 0.
''' </summary>
Public Class Item
    Inherits Chara
    Private fOut As Integer

    Public Sub MoveEx(pGs As GameScreen)
        Move(0, 1)

        If X < pGs.X Then
            fOut = 1
        ElseIf X + Width > pGs.X + pGs.Width Then
            fOut = 1
        ElseIf Y < pGs.Y Then
            fOut = 1
        ElseIf Y + Height > pGs.Y + pGs.Height Then
            fOut = 1
        End If


    End Sub

    Public ReadOnly Property Out As Integer
        Get
            Return fOut
        End Get
    End Property

End Class
