<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SubBodyProWin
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.SizeOpt0 = New System.Windows.Forms.NumericUpDown
        Me.SizeOpt1 = New System.Windows.Forms.NumericUpDown
        Me.OkKey = New System.Windows.Forms.Button
        Me.CancelKey = New System.Windows.Forms.Button
        Me.Frame1.SuspendLayout()
        CType(Me.SizeOpt0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SizeOpt1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.SizeOpt1)
        Me.Frame1.Controls.Add(Me.SizeOpt0)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(174, 80)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "位置 [mm] (&M)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "左(&L):"
        '
        'SizeOpt0
        '
        Me.SizeOpt0.Location = New System.Drawing.Point(70, 23)
        Me.SizeOpt0.Name = "SizeOpt0"
        Me.SizeOpt0.Size = New System.Drawing.Size(70, 19)
        Me.SizeOpt0.TabIndex = 2
        Me.SizeOpt0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "上(&T):"
        '
        'SizeOpt1
        '
        Me.SizeOpt1.Location = New System.Drawing.Point(70, 50)
        Me.SizeOpt1.Name = "SizeOpt1"
        Me.SizeOpt1.Size = New System.Drawing.Size(70, 19)
        Me.SizeOpt1.TabIndex = 4
        Me.SizeOpt1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(12, 104)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(84, 25)
        Me.OkKey.TabIndex = 5
        Me.OkKey.Text = "ＯＫ"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(102, 104)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(84, 25)
        Me.CancelKey.TabIndex = 6
        Me.CancelKey.Text = "キャンセル"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'SubBodyProWin
        '
        Me.AcceptButton = Me.OkKey
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelKey
        Me.ClientSize = New System.Drawing.Size(198, 141)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SubBodyProWin"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "本文BOXのプロパティ"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.SizeOpt0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SizeOpt1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SizeOpt0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SizeOpt1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents CancelKey As System.Windows.Forms.Button
End Class
