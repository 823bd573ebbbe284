''' <summary>
''' The box every character stands in: X and Y of its top-left corner, Width and Height.
''' </summary>
Public Class Chara
    Private fX As Integer
    Private fY As Integer
    Private fW As Integer
    Private fH As Integer

    Public Sub SetSize(pW As Integer, pH As Integer)
        fW = pW
        fH = pH
    End Sub

    Public Sub SetLocate(pX As Integer, pY As Integer)
        fX = pX
        fY = pY
    End Sub

    Public Sub SetParameters(pX As Integer, pY As Integer, pW As Integer, pH As Integer)
        SetLocate(pX, pY)
        SetSize(pW, pH)
    End Sub

    Public Sub Move(pX As Integer, pY As Integer)
        fX += pX
        fY += pY
    End Sub

    ''' <summary>
    ''' Draws the image at the box's corner, leaving out the transparent colour.
    ''' </summary>
    Public Sub Draw(pHnd As Integer)
        EDraw(fX, fY, pHnd, 1)
    End Sub

    Public Property X As Integer
        Get
            Return fX
        End Get
        Set(pX As Integer)
            fX = pX
        End Set
    End Property

    Public Property Y As Integer
        Get
            Return fY
        End Get
        Set(pY As Integer)
            fY = pY
        End Set
    End Property

    Public ReadOnly Property Width As Integer
        Get
            Return fW
        End Get
    End Property

    Public ReadOnly Property Height As Integer
        Get
            Return fH
        End Get
    End Property

End Class
