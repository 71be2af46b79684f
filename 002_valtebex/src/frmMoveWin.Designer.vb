<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMoveWin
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.InfoPanel = New System.Windows.Forms.Panel
        Me.InfoLabel = New System.Windows.Forms.Label
        Me.NewDirText = New System.Windows.Forms.TextBox
        Me.FKey = New System.Windows.Forms.Button
        Me.OkKey = New System.Windows.Forms.Button
        Me.CancelKey = New System.Windows.Forms.Button
        Me.DLabel = New System.Windows.Forms.Label
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog
        Me.HLPCtl = New System.Windows.Forms.HelpProvider
        Me.DefKey = New System.Windows.Forms.Button
        Me.InfoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'InfoPanel
        '
        Me.InfoPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoPanel.Controls.Add(Me.InfoLabel)
        Me.InfoPanel.Location = New System.Drawing.Point(12, 12)
        Me.InfoPanel.Name = "InfoPanel"
        Me.InfoPanel.Size = New System.Drawing.Size(166, 84)
        Me.InfoPanel.TabIndex = 0
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(14, 11)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(100, 58)
        Me.InfoLabel.TabIndex = 1
        Me.InfoLabel.Text = "Label1"
        '
        'NewDirText
        '
        Me.NewDirText.Location = New System.Drawing.Point(12, 118)
        Me.NewDirText.Name = "NewDirText"
        Me.NewDirText.Size = New System.Drawing.Size(286, 19)
        Me.NewDirText.TabIndex = 2
        '
        'FKey
        '
        Me.FKey.Location = New System.Drawing.Point(304, 118)
        Me.FKey.Name = "FKey"
        Me.FKey.Size = New System.Drawing.Size(30, 23)
        Me.FKey.TabIndex = 3
        Me.FKey.Text = "..."
        Me.FKey.UseVisualStyleBackColor = True
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(178, 158)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(75, 23)
        Me.OkKey.TabIndex = 4
        Me.OkKey.Text = "ＯＫ"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(259, 158)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(75, 23)
        Me.CancelKey.TabIndex = 5
        Me.CancelKey.Text = "キャンセル"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'DLabel
        '
        Me.DLabel.AutoSize = True
        Me.DLabel.Location = New System.Drawing.Point(12, 158)
        Me.DLabel.Name = "DLabel"
        Me.DLabel.Size = New System.Drawing.Size(38, 12)
        Me.DLabel.TabIndex = 5
        Me.DLabel.Text = "Label1"
        Me.DLabel.Visible = False
        '
        'DefKey
        '
        Me.DefKey.Location = New System.Drawing.Point(12, 158)
        Me.DefKey.Name = "DefKey"
        Me.DefKey.Size = New System.Drawing.Size(149, 23)
        Me.DefKey.TabIndex = 6
        Me.DefKey.Text = "標準のディレクトリに設定(&D)"
        Me.DefKey.UseVisualStyleBackColor = True
        '
        'frmMoveWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 196)
        Me.Controls.Add(Me.DefKey)
        Me.Controls.Add(Me.DLabel)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.FKey)
        Me.Controls.Add(Me.NewDirText)
        Me.Controls.Add(Me.InfoPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMoveWin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmMoveWin"
        Me.InfoPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InfoPanel As System.Windows.Forms.Panel
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents NewDirText As System.Windows.Forms.TextBox
    Friend WithEvents FKey As System.Windows.Forms.Button
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents CancelKey As System.Windows.Forms.Button
    Friend WithEvents DLabel As System.Windows.Forms.Label
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents HLPCtl As System.Windows.Forms.HelpProvider
    Friend WithEvents DefKey As System.Windows.Forms.Button
End Class
