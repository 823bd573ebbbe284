''' <summary>
''' Startup form: on load the stick option is enabled only when DxLib reports at least one joypad.
''' btnWindow sets vScreenMode to 1 and btnFull sets it to 0, and both then call Go. Go sets vDevice
''' from the checked radio button (0 for key, 1 for stick, unchanged if neither), hides the form and
''' calls modMain.Main.
''' </summary>
Public Class frmStartUp

    Private Sub btnWindow_Click(sender As Object, e As EventArgs) Handles btnWindow.Click
        vScreenMode = 1
        Go()
    End Sub

    Private Sub btnFull_Click(sender As Object, e As EventArgs) Handles btnFull.Click

        vScreenMode = 0
        Go()
    End Sub

    Public Sub Go()
        If rdbKey.Checked = True Then
            vDevice = 0
        End If

        If rdbStick.Checked = True Then
            vDevice = 1
        End If

        Me.Hide()
        Call modMain.Main()

    End Sub

    Private Sub frmStartUp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DxLibDLL.DX.GetJoypadNum > 0 Then
            rdbStick.Enabled = True
        Else
            rdbStick.Enabled = False
        End If
    End Sub


End Class
