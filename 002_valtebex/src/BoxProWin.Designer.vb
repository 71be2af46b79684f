<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxProWin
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
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.SizeOpt3 = New System.Windows.Forms.NumericUpDown
        Me.SizeOpt2 = New System.Windows.Forms.NumericUpDown
        Me.SizeOpt1 = New System.Windows.Forms.NumericUpDown
        Me.SizeOpt0 = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Frame6 = New System.Windows.Forms.GroupBox
        Me.CKey2 = New System.Windows.Forms.Button
        Me.FrameColor = New System.Windows.Forms.TextBox
        Me.FrameSize = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.FrameOpt = New System.Windows.Forms.CheckBox
        Me.BGColor = New System.Windows.Forms.TextBox
        Me.CKey1 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.TransOpt = New System.Windows.Forms.CheckBox
        Me.Frame5 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.CKey3 = New System.Windows.Forms.Button
        Me.FColor = New System.Windows.Forms.TextBox
        Me.FSize = New System.Windows.Forms.NumericUpDown
        Me.FSList = New System.Windows.Forms.ComboBox
        Me.FList = New System.Windows.Forms.ComboBox
        Me.GB1 = New System.Windows.Forms.GroupBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.BoxText = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.VAlignList = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.AlignList = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.WordOpt = New System.Windows.Forms.CheckBox
        Me.MlutiOpt = New System.Windows.Forms.CheckBox
        Me.Boxformat = New System.Windows.Forms.TextBox
        Me.TextMode = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.OkKey = New System.Windows.Forms.Button
        Me.CancelKey = New System.Windows.Forms.Button
        Me.ASetKey = New System.Windows.Forms.Button
        Me.HelpKey = New System.Windows.Forms.Button
        Me.HLPCtl = New System.Windows.Forms.HelpProvider
        Me.ColorDialog = New System.Windows.Forms.ColorDialog
        Me.FontDialog = New System.Windows.Forms.FontDialog
        Me.Label16 = New System.Windows.Forms.Label
        Me.FontCharSetOpt = New System.Windows.Forms.TextBox
        Me.FontExOpt = New System.Windows.Forms.CheckBox
        Me.Frame1.SuspendLayout()
        CType(Me.SizeOpt3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SizeOpt2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SizeOpt1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SizeOpt0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        Me.Frame6.SuspendLayout()
        CType(Me.FrameSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame5.SuspendLayout()
        CType(Me.FSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GB1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.SizeOpt3)
        Me.Frame1.Controls.Add(Me.SizeOpt2)
        Me.Frame1.Controls.Add(Me.SizeOpt1)
        Me.Frame1.Controls.Add(Me.SizeOpt0)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Location = New System.Drawing.Point(12, 12)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(131, 134)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "サイズ [mm] (&M)"
        '
        'SizeOpt3
        '
        Me.SizeOpt3.Location = New System.Drawing.Point(50, 97)
        Me.SizeOpt3.Name = "SizeOpt3"
        Me.SizeOpt3.Size = New System.Drawing.Size(59, 19)
        Me.SizeOpt3.TabIndex = 8
        Me.SizeOpt3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SizeOpt2
        '
        Me.SizeOpt2.Location = New System.Drawing.Point(50, 72)
        Me.SizeOpt2.Name = "SizeOpt2"
        Me.SizeOpt2.Size = New System.Drawing.Size(59, 19)
        Me.SizeOpt2.TabIndex = 6
        Me.SizeOpt2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SizeOpt1
        '
        Me.SizeOpt1.Location = New System.Drawing.Point(50, 47)
        Me.SizeOpt1.Name = "SizeOpt1"
        Me.SizeOpt1.Size = New System.Drawing.Size(59, 19)
        Me.SizeOpt1.TabIndex = 4
        Me.SizeOpt1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SizeOpt0
        '
        Me.SizeOpt0.Location = New System.Drawing.Point(50, 23)
        Me.SizeOpt0.Name = "SizeOpt0"
        Me.SizeOpt0.Size = New System.Drawing.Size(59, 19)
        Me.SizeOpt0.TabIndex = 2
        Me.SizeOpt0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Label4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Label3"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Label2"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Label1"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.Frame6)
        Me.Frame2.Controls.Add(Me.BGColor)
        Me.Frame2.Controls.Add(Me.CKey1)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.Controls.Add(Me.TransOpt)
        Me.Frame2.Location = New System.Drawing.Point(149, 12)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(308, 134)
        Me.Frame2.TabIndex = 9
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "スタイル"
        '
        'Frame6
        '
        Me.Frame6.Controls.Add(Me.CKey2)
        Me.Frame6.Controls.Add(Me.FrameColor)
        Me.Frame6.Controls.Add(Me.FrameSize)
        Me.Frame6.Controls.Add(Me.Label7)
        Me.Frame6.Controls.Add(Me.Label6)
        Me.Frame6.Controls.Add(Me.FrameOpt)
        Me.Frame6.Location = New System.Drawing.Point(6, 51)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Size = New System.Drawing.Size(246, 65)
        Me.Frame6.TabIndex = 14
        Me.Frame6.TabStop = False
        '
        'CKey2
        '
        Me.CKey2.Location = New System.Drawing.Point(217, 26)
        Me.CKey2.Name = "CKey2"
        Me.CKey2.Size = New System.Drawing.Size(19, 19)
        Me.CKey2.TabIndex = 20
        Me.CKey2.Text = "..."
        Me.CKey2.UseVisualStyleBackColor = True
        '
        'FrameColor
        '
        Me.FrameColor.Location = New System.Drawing.Point(158, 27)
        Me.FrameColor.Name = "FrameColor"
        Me.FrameColor.Size = New System.Drawing.Size(53, 19)
        Me.FrameColor.TabIndex = 19
        '
        'FrameSize
        '
        Me.FrameSize.DecimalPlaces = 1
        Me.FrameSize.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.FrameSize.Location = New System.Drawing.Point(59, 20)
        Me.FrameSize.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.FrameSize.Name = "FrameSize"
        Me.FrameSize.Size = New System.Drawing.Size(49, 19)
        Me.FrameSize.TabIndex = 17
        Me.FrameSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(114, 30)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 12)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Label7"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 12)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Label6"
        '
        'FrameOpt
        '
        Me.FrameOpt.AutoSize = True
        Me.FrameOpt.Location = New System.Drawing.Point(6, 0)
        Me.FrameOpt.Name = "FrameOpt"
        Me.FrameOpt.Size = New System.Drawing.Size(82, 16)
        Me.FrameOpt.TabIndex = 15
        Me.FrameOpt.Text = "CheckBox1"
        Me.FrameOpt.UseVisualStyleBackColor = True
        '
        'BGColor
        '
        Me.BGColor.Location = New System.Drawing.Point(145, 16)
        Me.BGColor.Name = "BGColor"
        Me.BGColor.Size = New System.Drawing.Size(53, 19)
        Me.BGColor.TabIndex = 12
        '
        'CKey1
        '
        Me.CKey1.Location = New System.Drawing.Point(204, 16)
        Me.CKey1.Name = "CKey1"
        Me.CKey1.Size = New System.Drawing.Size(19, 19)
        Me.CKey1.TabIndex = 13
        Me.CKey1.Text = "..."
        Me.CKey1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(94, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 12)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Label5"
        '
        'TransOpt
        '
        Me.TransOpt.AutoSize = True
        Me.TransOpt.Location = New System.Drawing.Point(6, 18)
        Me.TransOpt.Name = "TransOpt"
        Me.TransOpt.Size = New System.Drawing.Size(82, 16)
        Me.TransOpt.TabIndex = 10
        Me.TransOpt.Text = "CheckBox1"
        Me.TransOpt.UseVisualStyleBackColor = True
        '
        'Frame5
        '
        Me.Frame5.Controls.Add(Me.FontExOpt)
        Me.Frame5.Controls.Add(Me.Label16)
        Me.Frame5.Controls.Add(Me.FontCharSetOpt)
        Me.Frame5.Controls.Add(Me.Label9)
        Me.Frame5.Controls.Add(Me.Label8)
        Me.Frame5.Controls.Add(Me.CKey3)
        Me.Frame5.Controls.Add(Me.FColor)
        Me.Frame5.Controls.Add(Me.FSize)
        Me.Frame5.Controls.Add(Me.FSList)
        Me.Frame5.Controls.Add(Me.FList)
        Me.Frame5.Location = New System.Drawing.Point(12, 152)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(443, 86)
        Me.Frame5.TabIndex = 21
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "フォント(&F)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 47)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 12)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "Label9"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(213, 49)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 12)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Label8"
        '
        'CKey3
        '
        Me.CKey3.Location = New System.Drawing.Point(315, 45)
        Me.CKey3.Name = "CKey3"
        Me.CKey3.Size = New System.Drawing.Size(19, 19)
        Me.CKey3.TabIndex = 30
        Me.CKey3.Text = "..."
        Me.CKey3.UseVisualStyleBackColor = True
        '
        'FColor
        '
        Me.FColor.Location = New System.Drawing.Point(257, 45)
        Me.FColor.Name = "FColor"
        Me.FColor.Size = New System.Drawing.Size(53, 19)
        Me.FColor.TabIndex = 29
        '
        'FSize
        '
        Me.FSize.DecimalPlaces = 1
        Me.FSize.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.FSize.Location = New System.Drawing.Point(262, 17)
        Me.FSize.Name = "FSize"
        Me.FSize.Size = New System.Drawing.Size(48, 19)
        Me.FSize.TabIndex = 23
        Me.FSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.FSize.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'FSList
        '
        Me.FSList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FSList.FormattingEnabled = True
        Me.FSList.Items.AddRange(New Object() {"下線付きイタリックボールド"})
        Me.FSList.Location = New System.Drawing.Point(50, 44)
        Me.FSList.Name = "FSList"
        Me.FSList.Size = New System.Drawing.Size(155, 20)
        Me.FSList.TabIndex = 27
        '
        'FList
        '
        Me.FList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FList.FormattingEnabled = True
        Me.FList.Location = New System.Drawing.Point(8, 18)
        Me.FList.Name = "FList"
        Me.FList.Size = New System.Drawing.Size(243, 20)
        Me.FList.TabIndex = 22
        '
        'GB1
        '
        Me.GB1.Controls.Add(Me.Label15)
        Me.GB1.Controls.Add(Me.BoxText)
        Me.GB1.Controls.Add(Me.Label14)
        Me.GB1.Controls.Add(Me.Frame4)
        Me.GB1.Controls.Add(Me.WordOpt)
        Me.GB1.Controls.Add(Me.MlutiOpt)
        Me.GB1.Controls.Add(Me.Boxformat)
        Me.GB1.Controls.Add(Me.TextMode)
        Me.GB1.Controls.Add(Me.Label11)
        Me.GB1.Controls.Add(Me.Label10)
        Me.GB1.Location = New System.Drawing.Point(12, 244)
        Me.GB1.Name = "GB1"
        Me.GB1.Size = New System.Drawing.Size(443, 213)
        Me.GB1.TabIndex = 32
        Me.GB1.TabStop = False
        Me.GB1.Text = "GroupBox1"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 128)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(44, 12)
        Me.Label15.TabIndex = 45
        Me.Label15.Text = "Label15"
        '
        'BoxText
        '
        Me.BoxText.Location = New System.Drawing.Point(4, 143)
        Me.BoxText.Multiline = True
        Me.BoxText.Name = "BoxText"
        Me.BoxText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.BoxText.Size = New System.Drawing.Size(432, 58)
        Me.BoxText.TabIndex = 46
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(4, 111)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(432, 10)
        Me.Label14.TabIndex = 44
        '
        'Frame4
        '
        Me.Frame4.Controls.Add(Me.VAlignList)
        Me.Frame4.Controls.Add(Me.Label13)
        Me.Frame4.Controls.Add(Me.AlignList)
        Me.Frame4.Controls.Add(Me.Label12)
        Me.Frame4.Location = New System.Drawing.Point(202, 16)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(222, 89)
        Me.Frame4.TabIndex = 39
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "GroupBox2"
        '
        'VAlignList
        '
        Me.VAlignList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VAlignList.FormattingEnabled = True
        Me.VAlignList.Location = New System.Drawing.Point(60, 47)
        Me.VAlignList.Name = "VAlignList"
        Me.VAlignList.Size = New System.Drawing.Size(125, 20)
        Me.VAlignList.TabIndex = 43
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 55)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(44, 12)
        Me.Label13.TabIndex = 42
        Me.Label13.Text = "Label13"
        '
        'AlignList
        '
        Me.AlignList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AlignList.FormattingEnabled = True
        Me.AlignList.Location = New System.Drawing.Point(62, 18)
        Me.AlignList.Name = "AlignList"
        Me.AlignList.Size = New System.Drawing.Size(125, 20)
        Me.AlignList.TabIndex = 41
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 26)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(44, 12)
        Me.Label12.TabIndex = 40
        Me.Label12.Text = "Label12"
        '
        'WordOpt
        '
        Me.WordOpt.AutoSize = True
        Me.WordOpt.Location = New System.Drawing.Point(6, 89)
        Me.WordOpt.Name = "WordOpt"
        Me.WordOpt.Size = New System.Drawing.Size(82, 16)
        Me.WordOpt.TabIndex = 38
        Me.WordOpt.Text = "CheckBox1"
        Me.WordOpt.UseVisualStyleBackColor = True
        '
        'MlutiOpt
        '
        Me.MlutiOpt.AutoSize = True
        Me.MlutiOpt.Location = New System.Drawing.Point(8, 67)
        Me.MlutiOpt.Name = "MlutiOpt"
        Me.MlutiOpt.Size = New System.Drawing.Size(82, 16)
        Me.MlutiOpt.TabIndex = 37
        Me.MlutiOpt.Text = "CheckBox1"
        Me.MlutiOpt.UseVisualStyleBackColor = True
        '
        'Boxformat
        '
        Me.Boxformat.Location = New System.Drawing.Point(71, 42)
        Me.Boxformat.Name = "Boxformat"
        Me.Boxformat.Size = New System.Drawing.Size(125, 19)
        Me.Boxformat.TabIndex = 36
        '
        'TextMode
        '
        Me.TextMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TextMode.FormattingEnabled = True
        Me.TextMode.Location = New System.Drawing.Point(71, 16)
        Me.TextMode.Name = "TextMode"
        Me.TextMode.Size = New System.Drawing.Size(125, 20)
        Me.TextMode.TabIndex = 34
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(17, 45)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 12)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Label11"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(17, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 12)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "Label10"
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(139, 463)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(75, 25)
        Me.OkKey.TabIndex = 47
        Me.OkKey.Text = "Button1"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(220, 463)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(75, 25)
        Me.CancelKey.TabIndex = 48
        Me.CancelKey.Text = "Button2"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'ASetKey
        '
        Me.ASetKey.Location = New System.Drawing.Point(301, 463)
        Me.ASetKey.Name = "ASetKey"
        Me.ASetKey.Size = New System.Drawing.Size(75, 25)
        Me.ASetKey.TabIndex = 49
        Me.ASetKey.Text = "Button3"
        Me.ASetKey.UseVisualStyleBackColor = True
        '
        'HelpKey
        '
        Me.HelpKey.Location = New System.Drawing.Point(382, 463)
        Me.HelpKey.Name = "HelpKey"
        Me.HelpKey.Size = New System.Drawing.Size(75, 25)
        Me.HelpKey.TabIndex = 50
        Me.HelpKey.Text = "Button4"
        Me.HelpKey.UseVisualStyleBackColor = True
        '
        'FontDialog
        '
        Me.FontDialog.AllowVerticalFonts = False
        Me.FontDialog.FontMustExist = True
        Me.FontDialog.ShowColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(327, 20)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(44, 12)
        Me.Label16.TabIndex = 24
        Me.Label16.Text = "Label16"
        '
        'FontCharSetOpt
        '
        Me.FontCharSetOpt.Location = New System.Drawing.Point(371, 16)
        Me.FontCharSetOpt.Name = "FontCharSetOpt"
        Me.FontCharSetOpt.Size = New System.Drawing.Size(53, 19)
        Me.FontCharSetOpt.TabIndex = 25
        Me.FontCharSetOpt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FontExOpt
        '
        Me.FontExOpt.AutoSize = True
        Me.FontExOpt.Location = New System.Drawing.Point(8, 70)
        Me.FontExOpt.Name = "FontExOpt"
        Me.FontExOpt.Size = New System.Drawing.Size(82, 16)
        Me.FontExOpt.TabIndex = 31
        Me.FontExOpt.Text = "CheckBox1"
        Me.FontExOpt.UseVisualStyleBackColor = True
        '
        'BoxProWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 500)
        Me.Controls.Add(Me.HelpKey)
        Me.Controls.Add(Me.ASetKey)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.GB1)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BoxProWin"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "BoxProWin"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.SizeOpt3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SizeOpt2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SizeOpt1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SizeOpt0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame6.ResumeLayout(False)
        Me.Frame6.PerformLayout()
        CType(Me.FrameSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        CType(Me.FSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GB1.ResumeLayout(False)
        Me.GB1.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SizeOpt0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SizeOpt3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SizeOpt2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SizeOpt1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents BGColor As System.Windows.Forms.TextBox
    Friend WithEvents CKey1 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TransOpt As System.Windows.Forms.CheckBox
    Friend WithEvents Frame6 As System.Windows.Forms.GroupBox
    Friend WithEvents CKey2 As System.Windows.Forms.Button
    Friend WithEvents FrameColor As System.Windows.Forms.TextBox
    Friend WithEvents FrameSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FrameOpt As System.Windows.Forms.CheckBox
    Friend WithEvents Frame5 As System.Windows.Forms.GroupBox
    Friend WithEvents FList As System.Windows.Forms.ComboBox
    Friend WithEvents FSList As System.Windows.Forms.ComboBox
    Friend WithEvents FSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents CKey3 As System.Windows.Forms.Button
    Friend WithEvents FColor As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GB1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Boxformat As System.Windows.Forms.TextBox
    Friend WithEvents TextMode As System.Windows.Forms.ComboBox
    Friend WithEvents WordOpt As System.Windows.Forms.CheckBox
    Friend WithEvents MlutiOpt As System.Windows.Forms.CheckBox
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox
    Friend WithEvents VAlignList As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents AlignList As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents BoxText As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents CancelKey As System.Windows.Forms.Button
    Friend WithEvents ASetKey As System.Windows.Forms.Button
    Friend WithEvents HelpKey As System.Windows.Forms.Button
    Friend WithEvents HLPCtl As System.Windows.Forms.HelpProvider
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents FontExOpt As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents FontCharSetOpt As System.Windows.Forms.TextBox
End Class
