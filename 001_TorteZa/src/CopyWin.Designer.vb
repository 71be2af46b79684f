<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyWin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.CopyFileName = New System.Windows.Forms.Label
        Me.PB = New System.Windows.Forms.ProgressBar
        Me.CancelKey = New System.Windows.Forms.Button
        Me.CopyTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'CopyFileName
        '
        Me.CopyFileName.AutoSize = True
        Me.CopyFileName.Location = New System.Drawing.Point(12, 9)
        Me.CopyFileName.Name = "CopyFileName"
        Me.CopyFileName.Size = New System.Drawing.Size(38, 12)
        Me.CopyFileName.TabIndex = 0
        Me.CopyFileName.Text = "Label1"
        '
        'PB
        '
        Me.PB.Location = New System.Drawing.Point(14, 39)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(115, 26)
        Me.PB.TabIndex = 1
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(54, 81)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(75, 23)
        Me.CancelKey.TabIndex = 2
        Me.CancelKey.Text = "Button1"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'CopyTimer
        '
        Me.CopyTimer.Enabled = True
        Me.CopyTimer.Interval = 1000
        '
        'CopyWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 132)
        Me.ControlBox = False
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.CopyFileName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyWin"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "CopyWin"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CopyFileName As System.Windows.Forms.Label
    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    Friend WithEvents CancelKey As System.Windows.Forms.Button
    Friend WithEvents CopyTimer As System.Windows.Forms.Timer
End Class
