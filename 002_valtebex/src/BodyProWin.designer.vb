<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BodyProWin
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MarginGroup = New System.Windows.Forms.GroupBox
        Me.SizeOpt3 = New System.Windows.Forms.NumericUpDown
        Me.SizeOpt2 = New System.Windows.Forms.NumericUpDown
        Me.SizeOpt1 = New System.Windows.Forms.NumericUpDown
        Me.SizeOpt0 = New System.Windows.Forms.NumericUpDown
        Me.WidthInfo = New System.Windows.Forms.Label
        Me.HeightInfo = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.OkKey = New System.Windows.Forms.Button
        Me.CancelKey = New System.Windows.Forms.Button
        Me.ASetKey = New System.Windows.Forms.Button
        Me.HelpKey = New System.Windows.Forms.Button
        Me.HLPCtl = New System.Windows.Forms.HelpProvider
        Me.STree = New System.Windows.Forms.TreeView
        Me.Label12 = New System.Windows.Forms.Label
        Me.TategakiGroup = New System.Windows.Forms.GroupBox
        Me.TategakiOpt2 = New System.Windows.Forms.RadioButton
        Me.TategakiOpt1 = New System.Windows.Forms.RadioButton
        Me.TategakiOpt0 = New System.Windows.Forms.RadioButton
        Me.StyleGroup = New System.Windows.Forms.GroupBox
        Me.LineFeed = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.FSize = New System.Windows.Forms.NumericUpDown
        Me.FList = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.OriSpan = New System.Windows.Forms.NumericUpDown
        Me.OriOpt2 = New System.Windows.Forms.RadioButton
        Me.OriOpt1 = New System.Windows.Forms.RadioButton
        Me.OriOpt0 = New System.Windows.Forms.RadioButton
        Me.SousyokuGroup = New System.Windows.Forms.GroupBox
        Me.LineNoOpt = New System.Windows.Forms.CheckBox
        Me.PrintPageNoOpt = New System.Windows.Forms.CheckBox
        Me.PrintFileNameOpt = New System.Windows.Forms.CheckBox
        Me.WSOpt = New System.Windows.Forms.CheckBox
        Me.FontStyleOpt = New System.Windows.Forms.CheckBox
        Me.BackColorOpt = New System.Windows.Forms.CheckBox
        Me.ColorOpt = New System.Windows.Forms.CheckBox
        Me.DangumiGroup = New System.Windows.Forms.GroupBox
        Me.ColSpan = New System.Windows.Forms.NumericUpDown
        Me.ColsOpt = New System.Windows.Forms.NumericUpDown
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.DLabel = New System.Windows.Forms.Label
        Me.MarginGroup.SuspendLayout()
        CType(Me.SizeOpt3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SizeOpt2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SizeOpt1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SizeOpt0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TategakiGroup.SuspendLayout()
        Me.StyleGroup.SuspendLayout()
        CType(Me.FSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        CType(Me.OriSpan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SousyokuGroup.SuspendLayout()
        Me.DangumiGroup.SuspendLayout()
        CType(Me.ColSpan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColsOpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MarginGroup
        '
        Me.MarginGroup.Controls.Add(Me.SizeOpt3)
        Me.MarginGroup.Controls.Add(Me.SizeOpt2)
        Me.MarginGroup.Controls.Add(Me.SizeOpt1)
        Me.MarginGroup.Controls.Add(Me.SizeOpt0)
        Me.MarginGroup.Controls.Add(Me.WidthInfo)
        Me.MarginGroup.Controls.Add(Me.HeightInfo)
        Me.MarginGroup.Controls.Add(Me.Label4)
        Me.MarginGroup.Controls.Add(Me.Label3)
        Me.MarginGroup.Controls.Add(Me.Label2)
        Me.MarginGroup.Controls.Add(Me.Label1)
        Me.MarginGroup.Location = New System.Drawing.Point(14, 241)
        Me.MarginGroup.Name = "MarginGroup"
        Me.MarginGroup.Size = New System.Drawing.Size(172, 126)
        Me.MarginGroup.TabIndex = 3
        Me.MarginGroup.TabStop = False
        Me.MarginGroup.Text = "余白"
        '
        'SizeOpt3
        '
        Me.SizeOpt3.Location = New System.Drawing.Point(50, 94)
        Me.SizeOpt3.Name = "SizeOpt3"
        Me.SizeOpt3.Size = New System.Drawing.Size(61, 19)
        Me.SizeOpt3.TabIndex = 11
        Me.SizeOpt3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SizeOpt2
        '
        Me.SizeOpt2.Location = New System.Drawing.Point(50, 73)
        Me.SizeOpt2.Name = "SizeOpt2"
        Me.SizeOpt2.Size = New System.Drawing.Size(61, 19)
        Me.SizeOpt2.TabIndex = 9
        Me.SizeOpt2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SizeOpt1
        '
        Me.SizeOpt1.Location = New System.Drawing.Point(50, 41)
        Me.SizeOpt1.Name = "SizeOpt1"
        Me.SizeOpt1.Size = New System.Drawing.Size(50, 19)
        Me.SizeOpt1.TabIndex = 7
        Me.SizeOpt1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SizeOpt0
        '
        Me.SizeOpt0.Location = New System.Drawing.Point(50, 16)
        Me.SizeOpt0.Name = "SizeOpt0"
        Me.SizeOpt0.Size = New System.Drawing.Size(50, 19)
        Me.SizeOpt0.TabIndex = 5
        Me.SizeOpt0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'WidthInfo
        '
        Me.WidthInfo.AutoSize = True
        Me.WidthInfo.Location = New System.Drawing.Point(123, 94)
        Me.WidthInfo.Name = "WidthInfo"
        Me.WidthInfo.Size = New System.Drawing.Size(38, 12)
        Me.WidthInfo.TabIndex = 13
        Me.WidthInfo.Text = "Label6"
        '
        'HeightInfo
        '
        Me.HeightInfo.AutoSize = True
        Me.HeightInfo.Location = New System.Drawing.Point(112, 25)
        Me.HeightInfo.Name = "HeightInfo"
        Me.HeightInfo.Size = New System.Drawing.Size(38, 12)
        Me.HeightInfo.TabIndex = 12
        Me.HeightInfo.Text = "Label5"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 101)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 12)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Label4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 12)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Label3"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Label2"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Label1"
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(275, 503)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(75, 23)
        Me.OkKey.TabIndex = 44
        Me.OkKey.Text = "Button1"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(356, 503)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(75, 23)
        Me.CancelKey.TabIndex = 45
        Me.CancelKey.Text = "Button2"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'ASetKey
        '
        Me.ASetKey.Location = New System.Drawing.Point(437, 503)
        Me.ASetKey.Name = "ASetKey"
        Me.ASetKey.Size = New System.Drawing.Size(75, 23)
        Me.ASetKey.TabIndex = 46
        Me.ASetKey.Text = "Button3"
        Me.ASetKey.UseVisualStyleBackColor = True
        '
        'HelpKey
        '
        Me.HelpKey.Location = New System.Drawing.Point(518, 503)
        Me.HelpKey.Name = "HelpKey"
        Me.HelpKey.Size = New System.Drawing.Size(75, 23)
        Me.HelpKey.TabIndex = 47
        Me.HelpKey.Text = "Button4"
        Me.HelpKey.UseVisualStyleBackColor = True
        '
        'STree
        '
        Me.STree.HideSelection = False
        Me.STree.Location = New System.Drawing.Point(14, 24)
        Me.STree.Name = "STree"
        Me.STree.Size = New System.Drawing.Size(121, 192)
        Me.STree.TabIndex = 1
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(68, 12)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "設定項目(&S)"
        '
        'TategakiGroup
        '
        Me.TategakiGroup.Controls.Add(Me.TategakiOpt2)
        Me.TategakiGroup.Controls.Add(Me.TategakiOpt1)
        Me.TategakiGroup.Controls.Add(Me.TategakiOpt0)
        Me.TategakiGroup.Location = New System.Drawing.Point(209, 314)
        Me.TategakiGroup.Name = "TategakiGroup"
        Me.TategakiGroup.Size = New System.Drawing.Size(200, 115)
        Me.TategakiGroup.TabIndex = 40
        Me.TategakiGroup.TabStop = False
        Me.TategakiGroup.Text = "縦書き"
        '
        'TategakiOpt2
        '
        Me.TategakiOpt2.AutoSize = True
        Me.TategakiOpt2.Location = New System.Drawing.Point(15, 65)
        Me.TategakiOpt2.Name = "TategakiOpt2"
        Me.TategakiOpt2.Size = New System.Drawing.Size(92, 16)
        Me.TategakiOpt2.TabIndex = 43
        Me.TategakiOpt2.Text = "RadioButton3"
        Me.TategakiOpt2.UseVisualStyleBackColor = True
        '
        'TategakiOpt1
        '
        Me.TategakiOpt1.AutoSize = True
        Me.TategakiOpt1.Location = New System.Drawing.Point(15, 43)
        Me.TategakiOpt1.Name = "TategakiOpt1"
        Me.TategakiOpt1.Size = New System.Drawing.Size(92, 16)
        Me.TategakiOpt1.TabIndex = 42
        Me.TategakiOpt1.Text = "RadioButton2"
        Me.TategakiOpt1.UseVisualStyleBackColor = True
        '
        'TategakiOpt0
        '
        Me.TategakiOpt0.AutoSize = True
        Me.TategakiOpt0.Location = New System.Drawing.Point(15, 21)
        Me.TategakiOpt0.Name = "TategakiOpt0"
        Me.TategakiOpt0.Size = New System.Drawing.Size(92, 16)
        Me.TategakiOpt0.TabIndex = 41
        Me.TategakiOpt0.Text = "RadioButton1"
        Me.TategakiOpt0.UseVisualStyleBackColor = True
        '
        'StyleGroup
        '
        Me.StyleGroup.Controls.Add(Me.LineFeed)
        Me.StyleGroup.Controls.Add(Me.Label5)
        Me.StyleGroup.Controls.Add(Me.FSize)
        Me.StyleGroup.Controls.Add(Me.FList)
        Me.StyleGroup.Controls.Add(Me.Label10)
        Me.StyleGroup.Controls.Add(Me.Frame2)
        Me.StyleGroup.Location = New System.Drawing.Point(303, 24)
        Me.StyleGroup.Name = "StyleGroup"
        Me.StyleGroup.Size = New System.Drawing.Size(245, 176)
        Me.StyleGroup.TabIndex = 14
        Me.StyleGroup.TabStop = False
        Me.StyleGroup.Text = "スタイル"
        '
        'LineFeed
        '
        Me.LineFeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LineFeed.FormattingEnabled = True
        Me.LineFeed.Location = New System.Drawing.Point(61, 44)
        Me.LineFeed.Name = "LineFeed"
        Me.LineFeed.Size = New System.Drawing.Size(76, 20)
        Me.LineFeed.TabIndex = 19
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 12)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Label5"
        '
        'FSize
        '
        Me.FSize.DecimalPlaces = 1
        Me.FSize.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.FSize.Location = New System.Drawing.Point(181, 18)
        Me.FSize.Name = "FSize"
        Me.FSize.Size = New System.Drawing.Size(46, 19)
        Me.FSize.TabIndex = 17
        Me.FSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FList
        '
        Me.FList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FList.FormattingEnabled = True
        Me.FList.Location = New System.Drawing.Point(61, 18)
        Me.FList.Name = "FList"
        Me.FList.Size = New System.Drawing.Size(114, 20)
        Me.FList.TabIndex = 16
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(11, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 12)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Label10"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.OriSpan)
        Me.Frame2.Controls.Add(Me.OriOpt2)
        Me.Frame2.Controls.Add(Me.OriOpt1)
        Me.Frame2.Controls.Add(Me.OriOpt0)
        Me.Frame2.Location = New System.Drawing.Point(6, 73)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(214, 86)
        Me.Frame2.TabIndex = 20
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "折り返し文字数(&C)"
        '
        'OriSpan
        '
        Me.OriSpan.Location = New System.Drawing.Point(147, 40)
        Me.OriSpan.Name = "OriSpan"
        Me.OriSpan.Size = New System.Drawing.Size(46, 19)
        Me.OriSpan.TabIndex = 24
        Me.OriSpan.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OriOpt2
        '
        Me.OriOpt2.AutoSize = True
        Me.OriOpt2.Location = New System.Drawing.Point(8, 62)
        Me.OriOpt2.Name = "OriOpt2"
        Me.OriOpt2.Size = New System.Drawing.Size(92, 16)
        Me.OriOpt2.TabIndex = 23
        Me.OriOpt2.TabStop = True
        Me.OriOpt2.Text = "RadioButton1"
        Me.OriOpt2.UseVisualStyleBackColor = True
        '
        'OriOpt1
        '
        Me.OriOpt1.AutoSize = True
        Me.OriOpt1.Location = New System.Drawing.Point(8, 40)
        Me.OriOpt1.Name = "OriOpt1"
        Me.OriOpt1.Size = New System.Drawing.Size(133, 16)
        Me.OriOpt1.TabIndex = 22
        Me.OriOpt1.TabStop = True
        Me.OriOpt1.Text = "折り返し文字数を指定"
        Me.OriOpt1.UseVisualStyleBackColor = True
        '
        'OriOpt0
        '
        Me.OriOpt0.AutoSize = True
        Me.OriOpt0.Location = New System.Drawing.Point(8, 18)
        Me.OriOpt0.Name = "OriOpt0"
        Me.OriOpt0.Size = New System.Drawing.Size(92, 16)
        Me.OriOpt0.TabIndex = 21
        Me.OriOpt0.TabStop = True
        Me.OriOpt0.Text = "RadioButton1"
        Me.OriOpt0.UseVisualStyleBackColor = True
        '
        'SousyokuGroup
        '
        Me.SousyokuGroup.Controls.Add(Me.LineNoOpt)
        Me.SousyokuGroup.Controls.Add(Me.PrintPageNoOpt)
        Me.SousyokuGroup.Controls.Add(Me.PrintFileNameOpt)
        Me.SousyokuGroup.Controls.Add(Me.WSOpt)
        Me.SousyokuGroup.Controls.Add(Me.FontStyleOpt)
        Me.SousyokuGroup.Controls.Add(Me.BackColorOpt)
        Me.SousyokuGroup.Controls.Add(Me.ColorOpt)
        Me.SousyokuGroup.Location = New System.Drawing.Point(480, 219)
        Me.SousyokuGroup.Name = "SousyokuGroup"
        Me.SousyokuGroup.Size = New System.Drawing.Size(113, 176)
        Me.SousyokuGroup.TabIndex = 25
        Me.SousyokuGroup.TabStop = False
        Me.SousyokuGroup.Text = "装飾"
        '
        'LineNoOpt
        '
        Me.LineNoOpt.AutoSize = True
        Me.LineNoOpt.Location = New System.Drawing.Point(10, 149)
        Me.LineNoOpt.Name = "LineNoOpt"
        Me.LineNoOpt.Size = New System.Drawing.Size(82, 16)
        Me.LineNoOpt.TabIndex = 32
        Me.LineNoOpt.Text = "CheckBox7"
        Me.LineNoOpt.UseVisualStyleBackColor = True
        '
        'PrintPageNoOpt
        '
        Me.PrintPageNoOpt.AutoSize = True
        Me.PrintPageNoOpt.Location = New System.Drawing.Point(10, 127)
        Me.PrintPageNoOpt.Name = "PrintPageNoOpt"
        Me.PrintPageNoOpt.Size = New System.Drawing.Size(82, 16)
        Me.PrintPageNoOpt.TabIndex = 31
        Me.PrintPageNoOpt.Text = "CheckBox6"
        Me.PrintPageNoOpt.UseVisualStyleBackColor = True
        '
        'PrintFileNameOpt
        '
        Me.PrintFileNameOpt.AutoSize = True
        Me.PrintFileNameOpt.Location = New System.Drawing.Point(10, 105)
        Me.PrintFileNameOpt.Name = "PrintFileNameOpt"
        Me.PrintFileNameOpt.Size = New System.Drawing.Size(82, 16)
        Me.PrintFileNameOpt.TabIndex = 30
        Me.PrintFileNameOpt.Text = "CheckBox5"
        Me.PrintFileNameOpt.UseVisualStyleBackColor = True
        '
        'WSOpt
        '
        Me.WSOpt.AutoSize = True
        Me.WSOpt.Location = New System.Drawing.Point(10, 83)
        Me.WSOpt.Name = "WSOpt"
        Me.WSOpt.Size = New System.Drawing.Size(82, 16)
        Me.WSOpt.TabIndex = 29
        Me.WSOpt.Text = "CheckBox4"
        Me.WSOpt.UseVisualStyleBackColor = True
        '
        'FontStyleOpt
        '
        Me.FontStyleOpt.AutoSize = True
        Me.FontStyleOpt.Location = New System.Drawing.Point(10, 61)
        Me.FontStyleOpt.Name = "FontStyleOpt"
        Me.FontStyleOpt.Size = New System.Drawing.Size(82, 16)
        Me.FontStyleOpt.TabIndex = 28
        Me.FontStyleOpt.Text = "CheckBox3"
        Me.FontStyleOpt.UseVisualStyleBackColor = True
        '
        'BackColorOpt
        '
        Me.BackColorOpt.AutoSize = True
        Me.BackColorOpt.Location = New System.Drawing.Point(10, 41)
        Me.BackColorOpt.Name = "BackColorOpt"
        Me.BackColorOpt.Size = New System.Drawing.Size(82, 16)
        Me.BackColorOpt.TabIndex = 27
        Me.BackColorOpt.Text = "CheckBox2"
        Me.BackColorOpt.UseVisualStyleBackColor = True
        '
        'ColorOpt
        '
        Me.ColorOpt.AutoSize = True
        Me.ColorOpt.Location = New System.Drawing.Point(10, 19)
        Me.ColorOpt.Name = "ColorOpt"
        Me.ColorOpt.Size = New System.Drawing.Size(91, 16)
        Me.ColorOpt.TabIndex = 26
        Me.ColorOpt.Text = "カラー印刷(&R)"
        Me.ColorOpt.UseVisualStyleBackColor = True
        '
        'DangumiGroup
        '
        Me.DangumiGroup.Controls.Add(Me.ColSpan)
        Me.DangumiGroup.Controls.Add(Me.ColsOpt)
        Me.DangumiGroup.Controls.Add(Me.Label9)
        Me.DangumiGroup.Controls.Add(Me.Label8)
        Me.DangumiGroup.Controls.Add(Me.Label7)
        Me.DangumiGroup.Controls.Add(Me.Label6)
        Me.DangumiGroup.Location = New System.Drawing.Point(209, 216)
        Me.DangumiGroup.Name = "DangumiGroup"
        Me.DangumiGroup.Size = New System.Drawing.Size(158, 75)
        Me.DangumiGroup.TabIndex = 33
        Me.DangumiGroup.TabStop = False
        Me.DangumiGroup.Text = "段組み"
        '
        'ColSpan
        '
        Me.ColSpan.Location = New System.Drawing.Point(55, 43)
        Me.ColSpan.Name = "ColSpan"
        Me.ColSpan.Size = New System.Drawing.Size(46, 19)
        Me.ColSpan.TabIndex = 38
        Me.ColSpan.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColsOpt
        '
        Me.ColsOpt.Location = New System.Drawing.Point(55, 18)
        Me.ColsOpt.Name = "ColsOpt"
        Me.ColsOpt.Size = New System.Drawing.Size(46, 19)
        Me.ColsOpt.TabIndex = 35
        Me.ColsOpt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(103, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 12)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Label9"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(107, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 12)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "Label8"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 12)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "Label7"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 12)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "Label6"
        '
        'DLabel
        '
        Me.DLabel.AutoSize = True
        Me.DLabel.Location = New System.Drawing.Point(70, 478)
        Me.DLabel.Name = "DLabel"
        Me.DLabel.Size = New System.Drawing.Size(44, 12)
        Me.DLabel.TabIndex = 48
        Me.DLabel.Text = "Label11"
        Me.DLabel.Visible = False
        '
        'BodyProWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(603, 534)
        Me.Controls.Add(Me.DLabel)
        Me.Controls.Add(Me.DangumiGroup)
        Me.Controls.Add(Me.SousyokuGroup)
        Me.Controls.Add(Me.StyleGroup)
        Me.Controls.Add(Me.TategakiGroup)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.STree)
        Me.Controls.Add(Me.HelpKey)
        Me.Controls.Add(Me.ASetKey)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.MarginGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BodyProWin"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "BodyProWin"
        Me.MarginGroup.ResumeLayout(False)
        Me.MarginGroup.PerformLayout()
        CType(Me.SizeOpt3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SizeOpt2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SizeOpt1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SizeOpt0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TategakiGroup.ResumeLayout(False)
        Me.TategakiGroup.PerformLayout()
        Me.StyleGroup.ResumeLayout(False)
        Me.StyleGroup.PerformLayout()
        CType(Me.FSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.OriSpan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SousyokuGroup.ResumeLayout(False)
        Me.SousyokuGroup.PerformLayout()
        Me.DangumiGroup.ResumeLayout(False)
        Me.DangumiGroup.PerformLayout()
        CType(Me.ColSpan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColsOpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MarginGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents WidthInfo As System.Windows.Forms.Label
    Friend WithEvents HeightInfo As System.Windows.Forms.Label
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents CancelKey As System.Windows.Forms.Button
    Friend WithEvents ASetKey As System.Windows.Forms.Button
    Friend WithEvents HelpKey As System.Windows.Forms.Button
    Friend WithEvents SizeOpt3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SizeOpt2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SizeOpt1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SizeOpt0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents HLPCtl As System.Windows.Forms.HelpProvider
    Friend WithEvents STree As System.Windows.Forms.TreeView
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TategakiGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TategakiOpt2 As System.Windows.Forms.RadioButton
    Friend WithEvents TategakiOpt1 As System.Windows.Forms.RadioButton
    Friend WithEvents TategakiOpt0 As System.Windows.Forms.RadioButton
    Friend WithEvents StyleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents FList As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents OriSpan As System.Windows.Forms.NumericUpDown
    Friend WithEvents OriOpt2 As System.Windows.Forms.RadioButton
    Friend WithEvents OriOpt1 As System.Windows.Forms.RadioButton
    Friend WithEvents OriOpt0 As System.Windows.Forms.RadioButton
    Friend WithEvents LineFeed As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SousyokuGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LineNoOpt As System.Windows.Forms.CheckBox
    Friend WithEvents PrintPageNoOpt As System.Windows.Forms.CheckBox
    Friend WithEvents PrintFileNameOpt As System.Windows.Forms.CheckBox
    Friend WithEvents WSOpt As System.Windows.Forms.CheckBox
    Friend WithEvents FontStyleOpt As System.Windows.Forms.CheckBox
    Friend WithEvents BackColorOpt As System.Windows.Forms.CheckBox
    Friend WithEvents ColorOpt As System.Windows.Forms.CheckBox
    Friend WithEvents DangumiGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ColSpan As System.Windows.Forms.NumericUpDown
    Friend WithEvents ColsOpt As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DLabel As System.Windows.Forms.Label
End Class
