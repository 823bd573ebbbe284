''' <summary>
''' Checks the start-up form's input choice, the border each screen mode gives the window Init
''' opens, and how Title and GameMain end with the window closed. The joypad and the window both
''' come from the stub, so the pad is switched on by DXLIB_JOYPAD and the window is found among the
''' open forms.
''' </summary>
Public Class StartTests
    Inherits GameTest

    <Fact>
    Public Sub StartUpFormOffersJoystickOnlyWithPad()
        Using vForm As New frmStartUp
            vForm.Show()
            ' Without DXLIB_JOYPAD the stub reports no pad, so the joystick choice is disabled and
            ' the keyboard is chosen.
            Assert.False(vForm.rdbStick.Enabled)
            Assert.True(vForm.rdbKey.Checked)
        End Using
        Environment.SetEnvironmentVariable("DXLIB_JOYPAD", "1")
        Try
            Using vForm As New frmStartUp
                vForm.Show()
                Assert.True(vForm.rdbStick.Enabled)
            End Using
        Finally
            ' Clearing the variable in Finally keeps the pad off for the tests that follow.
            Environment.SetEnvironmentVariable("DXLIB_JOYPAD", Nothing)
        End Try
    End Sub

    <Theory>
    <InlineData(1, FormBorderStyle.FixedSingle)>
    <InlineData(0, FormBorderStyle.None)>
    Public Sub InitOpensGameWindowInScreenMode(pMode As Integer, pBorder As FormBorderStyle)
        vScreenMode = pMode
        Init()
        Try
            ' Single throws if more than one window is titled SYUNRAI, so GameEnd in Finally
            ' closes this one before the next case.
            Dim vWindow As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "SYUNRAI")
            Assert.Equal(pBorder, vWindow.FormBorderStyle)
        Finally
            GameEnd()
        End Try
    End Sub

    <Fact>
    Public Sub ClosedWindowEndsTitleAndPlay()
        ' GameTest left the window closed, so both calls end with exit status -1 and leave the
        ' lives and the stage as StandBy set them.
        Title()
        Assert.Equal(-1, vExitStat)
        GameMain()
        Assert.Equal(-1, vExitStat)
        Assert.Equal(3, vMyHelis)
        Assert.Equal(1, stage)
    End Sub

End Class
