<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmStartUp
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btnWindow = New System.Windows.Forms.Button()
        Me.btnFull = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdbKey = New System.Windows.Forms.RadioButton()
        Me.rdbStick = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'btnWindow
        '
        Me.btnWindow.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnWindow.Location = New System.Drawing.Point(146, 116)
        Me.btnWindow.Name = "btnWindow"
        Me.btnWindow.Size = New System.Drawing.Size(75, 23)
        Me.btnWindow.TabIndex = 0
        Me.btnWindow.Text = "ウィンドウ"
        Me.btnWindow.UseVisualStyleBackColor = true
        '
        'btnFull
        '
        Me.btnFull.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnFull.Location = New System.Drawing.Point(146, 160)
        Me.btnFull.Name = "btnFull"
        Me.btnFull.Size = New System.Drawing.Size(75, 23)
        Me.btnFull.TabIndex = 1
        Me.btnFull.Text = "フルスクリーン"
        Me.btnFull.UseVisualStyleBackColor = true
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.Font = New System.Drawing.Font("ＭＳ 明朝", 24!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic),System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Yellow
        Me.Label1.Location = New System.Drawing.Point(140, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 33)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "春雷"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdbStick)
        Me.GroupBox1.Controls.Add(Me.rdbKey)
        Me.GroupBox1.Location = New System.Drawing.Point(34, 194)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(316, 50)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = false
        '
        'rdbKey
        '
        Me.rdbKey.AutoSize = true
        Me.rdbKey.Checked = true
        Me.rdbKey.Location = New System.Drawing.Point(39, 18)
        Me.rdbKey.Name = "rdbKey"
        Me.rdbKey.Size = New System.Drawing.Size(72, 16)
        Me.rdbKey.TabIndex = 0
        Me.rdbKey.TabStop = true
        Me.rdbKey.Text = "キーボード"
        Me.rdbKey.UseVisualStyleBackColor = true
        '
        'rdbStick
        '
        Me.rdbStick.AutoSize = true
        Me.rdbStick.Location = New System.Drawing.Point(166, 18)
        Me.rdbStick.Name = "rdbStick"
        Me.rdbStick.Size = New System.Drawing.Size(88, 16)
        Me.rdbStick.TabIndex = 1
        Me.rdbStick.Text = "ジョイスティック"
        Me.rdbStick.UseVisualStyleBackColor = true
        '
        'frmStartUp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 261)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnFull)
        Me.Controls.Add(Me.btnWindow)
        Me.Name = "frmStartUp"
        Me.Text = "SYUNRAI STARTUP"
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents btnWindow As Button
    Friend WithEvents btnFull As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rdbStick As RadioButton
    Friend WithEvents rdbKey As RadioButton
End Class
