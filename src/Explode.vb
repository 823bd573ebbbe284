''' <summary>
''' An explosion at the top-left corner of what blew up: each picture of vHndBomb shows for
''' BOMB_SPD frames, and ExplodeEnd is 1 once the last has been shown.
''' </summary>
Public Class Explode
    Inherits Chara

    Private fHnd() As Integer
    Private fPics As Integer
    Private fCnt As Integer
    Private fEnd As Integer

    Public Sub New(pX As Integer, pY As Integer)
        Me.New(pX, pY, vHndBomb, 10)
    End Sub

    Protected Sub New(pX As Integer, pY As Integer, pHnd() As Integer, pPics As Integer)
        SetLocate(pX, pY)
        fHnd = pHnd
        fPics = pPics
    End Sub

    Public Overloads Sub Draw()
        DrawPicture(fHnd(fCnt \ BOMB_SPD))
        fCnt += 1
        If fCnt >= fPics * BOMB_SPD Then
            fEnd = 1
        End If
    End Sub

    Protected Overridable Sub DrawPicture(pHnd As Integer)
        Draw(pHnd)
    End Sub

    Public ReadOnly Property ExplodeEnd As Integer
        Get
            Return fEnd
        End Get
    End Property

End Class
