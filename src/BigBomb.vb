''' <summary>
''' The boss's explosion: the fifteen pictures of vHndBBomb, each centred on the boss.
''' </summary>
Public Class BigBomb
    Inherits Explode

    Public Sub New(pX As Integer, pY As Integer)
        MyBase.New(pX, pY, vHndBBomb, 15)
    End Sub

    Protected Overrides Sub DrawPicture(pHnd As Integer)
        EDrawRo(X, Y, 1, 0, pHnd, 1, 0)
    End Sub

End Class
