<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OverWriteWin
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
        Me.SFileInfo = New System.Windows.Forms.Label
        Me.DFileInfo = New System.Windows.Forms.Label
        Me.OverWriteKey = New System.Windows.Forms.Button
        Me.NoCopyKey = New System.Windows.Forms.Button
        Me.BackupKey = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.DLabel = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SFileTitle = New System.Windows.Forms.Label
        Me.DFileTitle = New System.Windows.Forms.Label
        Me.SFilename = New System.Windows.Forms.Label
        Me.DFilename = New System.Windows.Forms.Label
        Me.InfoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'InfoPanel
        '
        Me.InfoPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoPanel.Controls.Add(Me.InfoLabel)
        Me.InfoPanel.Location = New System.Drawing.Point(12, 12)
        Me.InfoPanel.Name = "InfoPanel"
        Me.InfoPanel.Size = New System.Drawing.Size(202, 29)
        Me.InfoPanel.TabIndex = 1
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(16, 9)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(94, 15)
        Me.InfoLabel.TabIndex = 1
        Me.InfoLabel.Text = "Label1"
        '
        'SFileInfo
        '
        Me.SFileInfo.AutoSize = True
        Me.SFileInfo.Location = New System.Drawing.Point(12, 108)
        Me.SFileInfo.Name = "SFileInfo"
        Me.SFileInfo.Size = New System.Drawing.Size(50, 12)
        Me.SFileInfo.TabIndex = 2
        Me.SFileInfo.Text = "SFileInfo"
        '
        'DFileInfo
        '
        Me.DFileInfo.AutoSize = True
        Me.DFileInfo.Location = New System.Drawing.Point(12, 205)
        Me.DFileInfo.Name = "DFileInfo"
        Me.DFileInfo.Size = New System.Drawing.Size(51, 12)
        Me.DFileInfo.TabIndex = 4
        Me.DFileInfo.Text = "DFileInfo"
        '
        'OverWriteKey
        '
        Me.OverWriteKey.Location = New System.Drawing.Point(94, 259)
        Me.OverWriteKey.Name = "OverWriteKey"
        Me.OverWriteKey.Size = New System.Drawing.Size(75, 23)
        Me.OverWriteKey.TabIndex = 6
        Me.OverWriteKey.Text = "Button1"
        Me.OverWriteKey.UseVisualStyleBackColor = True
        '
        'NoCopyKey
        '
        Me.NoCopyKey.Location = New System.Drawing.Point(175, 259)
        Me.NoCopyKey.Name = "NoCopyKey"
        Me.NoCopyKey.Size = New System.Drawing.Size(75, 23)
        Me.NoCopyKey.TabIndex = 7
        Me.NoCopyKey.Text = "Button2"
        Me.NoCopyKey.UseVisualStyleBackColor = True
        '
        'BackupKey
        '
        Me.BackupKey.Location = New System.Drawing.Point(256, 259)
        Me.BackupKey.Name = "BackupKey"
        Me.BackupKey.Size = New System.Drawing.Size(75, 23)
        Me.BackupKey.TabIndex = 8
        Me.BackupKey.Text = "Button3"
        Me.BackupKey.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(10, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(308, 10)
        Me.Label1.TabIndex = 9
        '
        'DLabel
        '
        Me.DLabel.AutoSize = True
        Me.DLabel.Location = New System.Drawing.Point(14, 264)
        Me.DLabel.Name = "DLabel"
        Me.DLabel.Size = New System.Drawing.Size(38, 12)
        Me.DLabel.TabIndex = 10
        Me.DLabel.Text = "Label2"
        Me.DLabel.Visible = False
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(10, 235)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(308, 10)
        Me.Label2.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(12, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(308, 10)
        Me.Label3.TabIndex = 12
        '
        'SFileTitle
        '
        Me.SFileTitle.BackColor = System.Drawing.SystemColors.Info
        Me.SFileTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SFileTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SFileTitle.Location = New System.Drawing.Point(10, 54)
        Me.SFileTitle.Name = "SFileTitle"
        Me.SFileTitle.Size = New System.Drawing.Size(50, 18)
        Me.SFileTitle.TabIndex = 13
        Me.SFileTitle.Text = "Label4"
        Me.SFileTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DFileTitle
        '
        Me.DFileTitle.BackColor = System.Drawing.SystemColors.Info
        Me.DFileTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DFileTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DFileTitle.Location = New System.Drawing.Point(12, 146)
        Me.DFileTitle.Name = "DFileTitle"
        Me.DFileTitle.Size = New System.Drawing.Size(50, 18)
        Me.DFileTitle.TabIndex = 14
        Me.DFileTitle.Text = "Label4"
        Me.DFileTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SFilename
        '
        Me.SFilename.AutoSize = True
        Me.SFilename.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SFilename.Location = New System.Drawing.Point(12, 82)
        Me.SFilename.Name = "SFilename"
        Me.SFilename.Size = New System.Drawing.Size(44, 12)
        Me.SFilename.TabIndex = 15
        Me.SFilename.Text = "Label4"
        '
        'DFilename
        '
        Me.DFilename.AutoSize = True
        Me.DFilename.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DFilename.Location = New System.Drawing.Point(12, 181)
        Me.DFilename.Name = "DFilename"
        Me.DFilename.Size = New System.Drawing.Size(44, 12)
        Me.DFilename.TabIndex = 16
        Me.DFilename.Text = "Label4"
        '
        'OverWriteWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 331)
        Me.Controls.Add(Me.DFilename)
        Me.Controls.Add(Me.SFilename)
        Me.Controls.Add(Me.DFileTitle)
        Me.Controls.Add(Me.SFileTitle)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BackupKey)
        Me.Controls.Add(Me.NoCopyKey)
        Me.Controls.Add(Me.OverWriteKey)
        Me.Controls.Add(Me.DFileInfo)
        Me.Controls.Add(Me.SFileInfo)
        Me.Controls.Add(Me.InfoPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "OverWriteWin"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "OverWriteWin"
        Me.InfoPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InfoPanel As System.Windows.Forms.Panel
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents SFileInfo As System.Windows.Forms.Label
    Friend WithEvents DFileInfo As System.Windows.Forms.Label
    Friend WithEvents OverWriteKey As System.Windows.Forms.Button
    Friend WithEvents NoCopyKey As System.Windows.Forms.Button
    Friend WithEvents BackupKey As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SFileTitle As System.Windows.Forms.Label
    Friend WithEvents DFileTitle As System.Windows.Forms.Label
    Friend WithEvents SFilename As System.Windows.Forms.Label
    Friend WithEvents DFilename As System.Windows.Forms.Label
End Class
