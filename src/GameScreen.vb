''' <summary>
''' Shows a fixed screen rectangle (fX, fY, fW by fH) as a window onto an image held by handle fHnd.
''' DrawEx copies the fW by fH region that starts at the source offset (fDrawX, fDrawY) to screen
''' position (fX, fY) through EDrawRe, with transparency off and no flip. Scroll and the ScrollX and
''' ScrollY setters change only that source offset, so the view pans across the image while the
''' on-screen rectangle stays put. A handle of -1, which the parameterless constructor sets along
''' with a 640 by 480 area at the origin, turns DrawEx into a no-op until SetHandle supplies an
''' image. For example, calling Scroll(0, -2) three times from offset 0 makes DrawEx read from
''' source row -6.
''' </summary>
Public Class GameScreen
    Private fX As Integer
    Private fY As Integer
    Private fW As Integer
    Private fH As Integer
    Private fDrawX As Integer
    Private fDrawY As Integer
    Private fHnd As Integer

    Public Sub New()
        fHnd = -1
        fX = 0
        fY = 0
        fW = 640
        fH = 480
        fDrawX = 0
        fDrawY = 0
    End Sub

    Public Sub New(pHnd As Integer, pX As Integer, pY As Integer, pW As Integer, pH As Integer, pDrawX As Integer, pDrawY As Integer)
        fHnd = pHnd
        fX = pX
        fY = pY
        fW = pW
        fH = pH
        fDrawX = pDrawX
        fDrawY = pDrawY
    End Sub

    Public Sub DrawEx()
        If fHnd <> -1 Then
            Call EDrawRe(fX, fY, fDrawX, fDrawY, fW, fH, fHnd, 0, 0)
        End If

    End Sub

    Public Sub Scroll(pX As Integer, pY As Integer)
        fDrawX += pX
        fDrawY += pY
    End Sub

    Public Sub SetHandle(pHnd As Integer)
        fHnd = pHnd
    End Sub

    Public ReadOnly Property X As Integer
        Get
            Return fX
        End Get

    End Property

    Public ReadOnly Property Y As Integer
        Get
            Return fY
        End Get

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

    Public Property ScrollX As Integer
        Get
            Return fDrawX
        End Get
        Set(pX As Integer)
            fDrawX = pX
        End Set
    End Property

    Public Property ScrollY As Integer
        Get
            Return fDrawY
        End Get
        Set(pY As Integer)
            fDrawY = pY
        End Set
    End Property

End Class
