<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KeyConfWin
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: プロシージャは、Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ModeKeyBox = New System.Windows.Forms.TextBox()
        Me.RedoKeyBox = New System.Windows.Forms.TextBox()
        Me.UndoKeyBox = New System.Windows.Forms.TextBox()
        Me.PrePrintKeyBox = New System.Windows.Forms.TextBox()
        Me.CancelKey = New System.Windows.Forms.Button()
        Me.OkKey = New System.Windows.Forms.Button()
        Me.PrintKeyBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.KeyInfo = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HPCtl = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'ModeKeyBox
        '
        Me.ModeKeyBox.AcceptsReturn = True
        Me.ModeKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.ModeKeyBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ModeKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ModeKeyBox.Location = New System.Drawing.Point(129, 130)
        Me.ModeKeyBox.MaxLength = 0
        Me.ModeKeyBox.Name = "ModeKeyBox"
        Me.ModeKeyBox.ReadOnly = True
        Me.ModeKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ModeKeyBox.Size = New System.Drawing.Size(121, 19)
        Me.ModeKeyBox.TabIndex = 11
        '
        'RedoKeyBox
        '
        Me.RedoKeyBox.AcceptsReturn = True
        Me.RedoKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.RedoKeyBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RedoKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RedoKeyBox.Location = New System.Drawing.Point(129, 106)
        Me.RedoKeyBox.MaxLength = 0
        Me.RedoKeyBox.Name = "RedoKeyBox"
        Me.RedoKeyBox.ReadOnly = True
        Me.RedoKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RedoKeyBox.Size = New System.Drawing.Size(121, 19)
        Me.RedoKeyBox.TabIndex = 9
        '
        'UndoKeyBox
        '
        Me.UndoKeyBox.AcceptsReturn = True
        Me.UndoKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.UndoKeyBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.UndoKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UndoKeyBox.Location = New System.Drawing.Point(129, 82)
        Me.UndoKeyBox.MaxLength = 0
        Me.UndoKeyBox.Name = "UndoKeyBox"
        Me.UndoKeyBox.ReadOnly = True
        Me.UndoKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UndoKeyBox.Size = New System.Drawing.Size(121, 19)
        Me.UndoKeyBox.TabIndex = 7
        '
        'PrePrintKeyBox
        '
        Me.PrePrintKeyBox.AcceptsReturn = True
        Me.PrePrintKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.PrePrintKeyBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PrePrintKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PrePrintKeyBox.Location = New System.Drawing.Point(129, 58)
        Me.PrePrintKeyBox.MaxLength = 0
        Me.PrePrintKeyBox.Name = "PrePrintKeyBox"
        Me.PrePrintKeyBox.ReadOnly = True
        Me.PrePrintKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrePrintKeyBox.Size = New System.Drawing.Size(121, 19)
        Me.PrePrintKeyBox.TabIndex = 4
        '
        'CancelKey
        '
        Me.CancelKey.BackColor = System.Drawing.SystemColors.Control
        Me.CancelKey.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelKey.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelKey.Location = New System.Drawing.Point(169, 160)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelKey.Size = New System.Drawing.Size(80, 25)
        Me.CancelKey.TabIndex = 13
        Me.CancelKey.Text = "キャンセル"
        Me.CancelKey.UseVisualStyleBackColor = False
        '
        'OkKey
        '
        Me.OkKey.BackColor = System.Drawing.SystemColors.Control
        Me.OkKey.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkKey.Location = New System.Drawing.Point(81, 160)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkKey.Size = New System.Drawing.Size(80, 25)
        Me.OkKey.TabIndex = 12
        Me.OkKey.Text = "ＯＫ"
        Me.OkKey.UseVisualStyleBackColor = False
        '
        'PrintKeyBox
        '
        Me.PrintKeyBox.AcceptsReturn = True
        Me.PrintKeyBox.BackColor = System.Drawing.SystemColors.Window
        Me.PrintKeyBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PrintKeyBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PrintKeyBox.Location = New System.Drawing.Point(129, 33)
        Me.PrintKeyBox.MaxLength = 0
        Me.PrintKeyBox.Name = "PrintKeyBox"
        Me.PrintKeyBox.ReadOnly = True
        Me.PrintKeyBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrintKeyBox.Size = New System.Drawing.Size(121, 19)
        Me.PrintKeyBox.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(12, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(97, 12)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "モード切替実行(&C)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(12, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(83, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "やり直し実行(&Y)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(87, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "元に戻す実行(&Z)"
        '
        'KeyInfo
        '
        Me.KeyInfo.AutoSize = True
        Me.KeyInfo.BackColor = System.Drawing.SystemColors.Control
        Me.KeyInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.KeyInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.KeyInfo.Location = New System.Drawing.Point(12, 9)
        Me.KeyInfo.Name = "KeyInfo"
        Me.KeyInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.KeyInfo.Size = New System.Drawing.Size(221, 12)
        Me.KeyInfo.TabIndex = 0
        Me.KeyInfo.Text = "各機能のショートカットキーを設定してください。"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "プレビュー印刷実行(&R)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(68, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "印刷実行(&P)"
        '
        'KeyConfWin
        '
        Me.AcceptButton = Me.OkKey
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelKey
        Me.ClientSize = New System.Drawing.Size(266, 197)
        Me.Controls.Add(Me.ModeKeyBox)
        Me.Controls.Add(Me.RedoKeyBox)
        Me.Controls.Add(Me.UndoKeyBox)
        Me.Controls.Add(Me.PrePrintKeyBox)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.PrintKeyBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.KeyInfo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "KeyConfWin"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "KeyConfWin"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ModeKeyBox As System.Windows.Forms.TextBox
    Public WithEvents RedoKeyBox As System.Windows.Forms.TextBox
    Public WithEvents UndoKeyBox As System.Windows.Forms.TextBox
    Public WithEvents PrePrintKeyBox As System.Windows.Forms.TextBox
    Public WithEvents CancelKey As System.Windows.Forms.Button
    Public WithEvents OkKey As System.Windows.Forms.Button
    Public WithEvents PrintKeyBox As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents KeyInfo As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HPCtl As System.Windows.Forms.HelpProvider
End Class
