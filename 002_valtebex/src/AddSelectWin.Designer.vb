<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddSelectWin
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.SelOpt0 = New System.Windows.Forms.RadioButton
        Me.SelOpt1 = New System.Windows.Forms.RadioButton
        Me.OkKey = New System.Windows.Forms.Button
        Me.CancelKey = New System.Windows.Forms.Button
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.SelOpt0)
        Me.Frame1.Controls.Add(Me.SelOpt1)
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(174, 70)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "追加するもの"
        '
        'SelOpt0
        '
        Me.SelOpt0.AutoSize = True
        Me.SelOpt0.Checked = True
        Me.SelOpt0.Location = New System.Drawing.Point(12, 20)
        Me.SelOpt0.Name = "SelOpt0"
        Me.SelOpt0.TabIndex = 1
        Me.SelOpt0.TabStop = True
        Me.SelOpt0.Text = "ボックス(&B)"
        '
        'SelOpt1
        '
        Me.SelOpt1.AutoSize = True
        Me.SelOpt1.Location = New System.Drawing.Point(12, 44)
        Me.SelOpt1.Name = "SelOpt1"
        Me.SelOpt1.TabIndex = 2
        Me.SelOpt1.Text = "本文BOX(&H)"
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(12, 94)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(84, 25)
        Me.OkKey.TabIndex = 3
        Me.OkKey.Text = "ＯＫ"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(102, 94)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(84, 25)
        Me.CancelKey.TabIndex = 4
        Me.CancelKey.Text = "キャンセル"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'AddSelectWin
        '
        Me.AcceptButton = Me.OkKey
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelKey
        Me.ClientSize = New System.Drawing.Size(198, 131)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddSelectWin"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "追加"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents SelOpt0 As System.Windows.Forms.RadioButton
    Friend WithEvents SelOpt1 As System.Windows.Forms.RadioButton
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents CancelKey As System.Windows.Forms.Button
End Class
