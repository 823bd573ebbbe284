''' <summary>
''' An enemy bullet in a slot of oBallet: a Shot that Enemy.Fire sends at BALLET_SPD.
''' </summary>
Public Class Ballet
    Inherits Shot

End Class
