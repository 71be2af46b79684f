Partial Class PrevWin
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrevWin))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.TBImage = New System.Windows.Forms.ImageList(Me.components)
        Me.mBox = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mAddTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mAddUpper = New System.Windows.Forms.ToolStripMenuItem()
        Me.mAddBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mCentering = New System.Windows.Forms.ToolStripMenuItem()
        Me.mAddLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.mAddRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.mCentering2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBar4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mSizeTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mAddWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.mAddHeight = New System.Windows.Forms.ToolStripMenuItem()
        Me.mAddWH = New System.Windows.Forms.ToolStripMenuItem()
        Me.mAddText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBar5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mMoveFront = New System.Windows.Forms.ToolStripMenuItem()
        Me.mMoveRear = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBar7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mBoxDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mBar6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mBoxPro = New System.Windows.Forms.ToolStripMenuItem()
        Me.mPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mNextPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mPrePage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mGoTopPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mGoEndPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mPopupBar1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mBoxAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.Paper = New System.Windows.Forms.Panel()
        Me.VBarBottom = New System.Windows.Forms.Label()
        Me.VBarRight = New System.Windows.Forms.Label()
        Me.VBarLeft = New System.Windows.Forms.Label()
        Me.VBarTop = New System.Windows.Forms.Label()
        Me.MarginLine7 = New System.Windows.Forms.Label()
        Me.MarginLine6 = New System.Windows.Forms.Label()
        Me.MarginLine5 = New System.Windows.Forms.Label()
        Me.MarginLine4 = New System.Windows.Forms.Label()
        Me.MarginLine3 = New System.Windows.Forms.Label()
        Me.MarginLine2 = New System.Windows.Forms.Label()
        Me.MarginLine1 = New System.Windows.Forms.Label()
        Me.MarginLine0 = New System.Windows.Forms.Label()
        Me.MBar3 = New System.Windows.Forms.Label()
        Me.MBar2 = New System.Windows.Forms.Label()
        Me.MBar1 = New System.Windows.Forms.Label()
        Me.MBar0 = New System.Windows.Forms.Label()
        Me.MaskPic = New System.Windows.Forms.PictureBox()
        Me.NSScroll = New System.Windows.Forms.VScrollBar()
        Me.WEScroll = New System.Windows.Forms.HScrollBar()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolBar.SuspendLayout()
        Me.mBox.SuspendLayout()
        Me.mPopup.SuspendLayout()
        Me.Paper.SuspendLayout()
        CType(Me.MaskPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(548, 25)
        Me.ToolBar.TabIndex = 0
        Me.ToolBar.Text = "ToolStrip1"
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(0, 443)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusBar.Size = New System.Drawing.Size(548, 22)
        Me.StatusBar.TabIndex = 1
        Me.StatusBar.Text = "StatusStrip1"
        '
        'TBImage
        '
        Me.TBImage.ImageStream = CType(resources.GetObject("TBImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TBImage.TransparentColor = System.Drawing.Color.Silver
        Me.TBImage.Images.SetKeyName(0, "TB_END")
        Me.TBImage.Images.SetKeyName(1, "TB_DELTE")
        Me.TBImage.Images.SetKeyName(2, "TB_DOC")
        Me.TBImage.Images.SetKeyName(3, "TB_EDITMODE")
        Me.TBImage.Images.SetKeyName(4, "TB_HELP")
        Me.TBImage.Images.SetKeyName(5, "TB_PREPRINT")
        Me.TBImage.Images.SetKeyName(6, "TB_PREVMODE")
        Me.TBImage.Images.SetKeyName(7, "TB_PRINT")
        Me.TBImage.Images.SetKeyName(8, "TB_PROP")
        Me.TBImage.Images.SetKeyName(9, "TB_REDO")
        Me.TBImage.Images.SetKeyName(10, "TB_SETUP")
        Me.TBImage.Images.SetKeyName(11, "TB_UNDO")
        Me.TBImage.Images.SetKeyName(12, "TB_GOMI")
        Me.TBImage.Images.SetKeyName(13, "TB_GOENDPAGE")
        Me.TBImage.Images.SetKeyName(14, "TB_GOTOPPAGE")
        Me.TBImage.Images.SetKeyName(15, "TB_PREVPAGE")
        Me.TBImage.Images.SetKeyName(16, "TB_NEXTPAGE")
        '
        'mBox
        '
        Me.mBox.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mAddTop, Me.mBar4, Me.mSizeTop, Me.mBar5, Me.mMoveFront, Me.mMoveRear, Me.mBar7, Me.mBoxDelete, Me.mBar6, Me.mBoxPro})
        Me.mBox.Name = "ContextMenuStrip1"
        Me.mBox.Size = New System.Drawing.Size(156, 160)
        '
        'mAddTop
        '
        Me.mAddTop.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mAddUpper, Me.mAddBottom, Me.mCentering, Me.mAddLeft, Me.mAddRight, Me.mCentering2})
        Me.mAddTop.Name = "mAddTop"
        Me.mAddTop.Size = New System.Drawing.Size(155, 22)
        Me.mAddTop.Text = "配置変更(&A)"
        '
        'mAddUpper
        '
        Me.mAddUpper.Name = "mAddUpper"
        Me.mAddUpper.Size = New System.Drawing.Size(154, 22)
        Me.mAddUpper.Text = "上端(&U)"
        '
        'mAddBottom
        '
        Me.mAddBottom.Name = "mAddBottom"
        Me.mAddBottom.Size = New System.Drawing.Size(154, 22)
        Me.mAddBottom.Text = "下端(&B)"
        '
        'mCentering
        '
        Me.mCentering.Name = "mCentering"
        Me.mCentering.Size = New System.Drawing.Size(154, 22)
        Me.mCentering.Text = "中央(縦方向)(&S)"
        '
        'mAddLeft
        '
        Me.mAddLeft.Name = "mAddLeft"
        Me.mAddLeft.Size = New System.Drawing.Size(154, 22)
        Me.mAddLeft.Text = "左端(&L)"
        '
        'mAddRight
        '
        Me.mAddRight.Name = "mAddRight"
        Me.mAddRight.Size = New System.Drawing.Size(154, 22)
        Me.mAddRight.Text = "右端(&R)"
        '
        'mCentering2
        '
        Me.mCentering2.Name = "mCentering2"
        Me.mCentering2.Size = New System.Drawing.Size(154, 22)
        Me.mCentering2.Text = "中央(横方向)(&C)"
        '
        'mBar4
        '
        Me.mBar4.Name = "mBar4"
        Me.mBar4.Size = New System.Drawing.Size(152, 6)
        '
        'mSizeTop
        '
        Me.mSizeTop.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mAddWidth, Me.mAddHeight, Me.mAddWH, Me.mAddText})
        Me.mSizeTop.Name = "mSizeTop"
        Me.mSizeTop.Size = New System.Drawing.Size(155, 22)
        Me.mSizeTop.Text = "サイズ変更(&S)"
        '
        'mAddWidth
        '
        Me.mAddWidth.Name = "mAddWidth"
        Me.mAddWidth.Size = New System.Drawing.Size(171, 22)
        Me.mAddWidth.Text = "幅一杯(&W)"
        '
        'mAddHeight
        '
        Me.mAddHeight.Name = "mAddHeight"
        Me.mAddHeight.Size = New System.Drawing.Size(171, 22)
        Me.mAddHeight.Text = "高さ一杯(&H)"
        '
        'mAddWH
        '
        Me.mAddWH.Name = "mAddWH"
        Me.mAddWH.Size = New System.Drawing.Size(171, 22)
        Me.mAddWH.Text = "幅高さ一杯(&Z)"
        '
        'mAddText
        '
        Me.mAddText.Name = "mAddText"
        Me.mAddText.Size = New System.Drawing.Size(171, 22)
        Me.mAddText.Text = "テキストに合わせる(&T)"
        Me.mAddText.Visible = False
        '
        'mBar5
        '
        Me.mBar5.Name = "mBar5"
        Me.mBar5.Size = New System.Drawing.Size(152, 6)
        '
        'mMoveFront
        '
        Me.mMoveFront.Name = "mMoveFront"
        Me.mMoveFront.Size = New System.Drawing.Size(155, 22)
        Me.mMoveFront.Text = "最前面に移動(&F)"
        '
        'mMoveRear
        '
        Me.mMoveRear.Name = "mMoveRear"
        Me.mMoveRear.Size = New System.Drawing.Size(155, 22)
        Me.mMoveRear.Text = "最背面に移動(&B)"
        '
        'mBar7
        '
        Me.mBar7.Name = "mBar7"
        Me.mBar7.Size = New System.Drawing.Size(152, 6)
        '
        'mBoxDelete
        '
        Me.mBoxDelete.Name = "mBoxDelete"
        Me.mBoxDelete.Size = New System.Drawing.Size(155, 22)
        Me.mBoxDelete.Text = "削除(&D)"
        '
        'mBar6
        '
        Me.mBar6.Name = "mBar6"
        Me.mBar6.Size = New System.Drawing.Size(152, 6)
        '
        'mBoxPro
        '
        Me.mBoxPro.Name = "mBoxPro"
        Me.mBoxPro.Size = New System.Drawing.Size(155, 22)
        Me.mBoxPro.Text = "プロパティ(&P)..."
        '
        'mPopup
        '
        Me.mPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mNextPage, Me.mPrePage, Me.mGoTopPage, Me.mGoEndPage, Me.mPopupBar1, Me.mBoxAdd})
        Me.mPopup.Name = "mPopup"
        Me.mPopup.Size = New System.Drawing.Size(174, 120)
        '
        'mNextPage
        '
        Me.mNextPage.Name = "mNextPage"
        Me.mNextPage.Size = New System.Drawing.Size(173, 22)
        Me.mNextPage.Text = "次ページ(&N)"
        '
        'mPrePage
        '
        Me.mPrePage.Name = "mPrePage"
        Me.mPrePage.Size = New System.Drawing.Size(173, 22)
        Me.mPrePage.Text = "前ページ(&P)"
        '
        'mGoTopPage
        '
        Me.mGoTopPage.Name = "mGoTopPage"
        Me.mGoTopPage.Size = New System.Drawing.Size(173, 22)
        Me.mGoTopPage.Text = "先頭ページへ(&T)"
        '
        'mGoEndPage
        '
        Me.mGoEndPage.Name = "mGoEndPage"
        Me.mGoEndPage.Size = New System.Drawing.Size(173, 22)
        Me.mGoEndPage.Text = "最終ページへ(&E)"
        '
        'mPopupBar1
        '
        Me.mPopupBar1.Name = "mPopupBar1"
        Me.mPopupBar1.Size = New System.Drawing.Size(170, 6)
        '
        'mBoxAdd
        '
        Me.mBoxAdd.Name = "mBoxAdd"
        Me.mBoxAdd.Size = New System.Drawing.Size(173, 22)
        Me.mBoxAdd.Text = "BOXの新規追加(&G)..."
        '
        'Paper
        '
        Me.Paper.BackColor = System.Drawing.Color.White
        Me.Paper.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Paper.Controls.Add(Me.VBarBottom)
        Me.Paper.Controls.Add(Me.VBarRight)
        Me.Paper.Controls.Add(Me.VBarLeft)
        Me.Paper.Controls.Add(Me.VBarTop)
        Me.Paper.Controls.Add(Me.MarginLine7)
        Me.Paper.Controls.Add(Me.MarginLine6)
        Me.Paper.Controls.Add(Me.MarginLine5)
        Me.Paper.Controls.Add(Me.MarginLine4)
        Me.Paper.Controls.Add(Me.MarginLine3)
        Me.Paper.Controls.Add(Me.MarginLine2)
        Me.Paper.Controls.Add(Me.MarginLine1)
        Me.Paper.Controls.Add(Me.MarginLine0)
        Me.Paper.Controls.Add(Me.MBar3)
        Me.Paper.Controls.Add(Me.MBar2)
        Me.Paper.Controls.Add(Me.MBar1)
        Me.Paper.Controls.Add(Me.MBar0)
        Me.Paper.Location = New System.Drawing.Point(3, 3)
        Me.Paper.Name = "Paper"
        Me.Paper.Size = New System.Drawing.Size(250, 188)
        Me.Paper.TabIndex = 29
        '
        'VBarBottom
        '
        Me.VBarBottom.BackColor = System.Drawing.Color.Black
        Me.VBarBottom.Location = New System.Drawing.Point(145, 59)
        Me.VBarBottom.Name = "VBarBottom"
        Me.VBarBottom.Size = New System.Drawing.Size(80, 1)
        Me.VBarBottom.TabIndex = 36
        Me.VBarBottom.Visible = False
        '
        'VBarRight
        '
        Me.VBarRight.BackColor = System.Drawing.Color.Black
        Me.VBarRight.Location = New System.Drawing.Point(231, 14)
        Me.VBarRight.Name = "VBarRight"
        Me.VBarRight.Size = New System.Drawing.Size(1, 46)
        Me.VBarRight.TabIndex = 35
        Me.VBarRight.Visible = False
        '
        'VBarLeft
        '
        Me.VBarLeft.BackColor = System.Drawing.Color.Black
        Me.VBarLeft.Location = New System.Drawing.Point(145, 13)
        Me.VBarLeft.Name = "VBarLeft"
        Me.VBarLeft.Size = New System.Drawing.Size(1, 46)
        Me.VBarLeft.TabIndex = 34
        Me.VBarLeft.Visible = False
        '
        'VBarTop
        '
        Me.VBarTop.BackColor = System.Drawing.Color.Black
        Me.VBarTop.Location = New System.Drawing.Point(152, 13)
        Me.VBarTop.Name = "VBarTop"
        Me.VBarTop.Size = New System.Drawing.Size(80, 1)
        Me.VBarTop.TabIndex = 33
        Me.VBarTop.Visible = False
        '
        'MarginLine7
        '
        Me.MarginLine7.Location = New System.Drawing.Point(16, 160)
        Me.MarginLine7.Name = "MarginLine7"
        Me.MarginLine7.Size = New System.Drawing.Size(67, 13)
        Me.MarginLine7.TabIndex = 32
        Me.MarginLine7.Text = "MarginLine7"
        '
        'MarginLine6
        '
        Me.MarginLine6.Location = New System.Drawing.Point(16, 147)
        Me.MarginLine6.Name = "MarginLine6"
        Me.MarginLine6.Size = New System.Drawing.Size(67, 13)
        Me.MarginLine6.TabIndex = 31
        Me.MarginLine6.Text = "MarginLine6"
        '
        'MarginLine5
        '
        Me.MarginLine5.Location = New System.Drawing.Point(16, 134)
        Me.MarginLine5.Name = "MarginLine5"
        Me.MarginLine5.Size = New System.Drawing.Size(67, 13)
        Me.MarginLine5.TabIndex = 30
        Me.MarginLine5.Text = "MarginLine5"
        '
        'MarginLine4
        '
        Me.MarginLine4.Location = New System.Drawing.Point(16, 121)
        Me.MarginLine4.Name = "MarginLine4"
        Me.MarginLine4.Size = New System.Drawing.Size(67, 13)
        Me.MarginLine4.TabIndex = 29
        Me.MarginLine4.Text = "MarginLine4"
        '
        'MarginLine3
        '
        Me.MarginLine3.Location = New System.Drawing.Point(16, 108)
        Me.MarginLine3.Name = "MarginLine3"
        Me.MarginLine3.Size = New System.Drawing.Size(67, 13)
        Me.MarginLine3.TabIndex = 28
        Me.MarginLine3.Text = "MarginLine3"
        '
        'MarginLine2
        '
        Me.MarginLine2.Location = New System.Drawing.Point(16, 95)
        Me.MarginLine2.Name = "MarginLine2"
        Me.MarginLine2.Size = New System.Drawing.Size(67, 13)
        Me.MarginLine2.TabIndex = 27
        Me.MarginLine2.Text = "MarginLine2"
        '
        'MarginLine1
        '
        Me.MarginLine1.Location = New System.Drawing.Point(16, 82)
        Me.MarginLine1.Name = "MarginLine1"
        Me.MarginLine1.Size = New System.Drawing.Size(67, 13)
        Me.MarginLine1.TabIndex = 26
        Me.MarginLine1.Text = "MarginLine1"
        '
        'MarginLine0
        '
        Me.MarginLine0.Location = New System.Drawing.Point(16, 69)
        Me.MarginLine0.Name = "MarginLine0"
        Me.MarginLine0.Size = New System.Drawing.Size(67, 13)
        Me.MarginLine0.TabIndex = 25
        Me.MarginLine0.Text = "MarginLine0"
        '
        'MBar3
        '
        Me.MBar3.Location = New System.Drawing.Point(16, 50)
        Me.MBar3.Name = "MBar3"
        Me.MBar3.Size = New System.Drawing.Size(38, 10)
        Me.MBar3.TabIndex = 10
        Me.MBar3.Text = "MBar3"
        '
        'MBar2
        '
        Me.MBar2.AutoSize = True
        Me.MBar2.Location = New System.Drawing.Point(16, 38)
        Me.MBar2.Name = "MBar2"
        Me.MBar2.Size = New System.Drawing.Size(38, 12)
        Me.MBar2.TabIndex = 9
        Me.MBar2.Text = "MBar2"
        '
        'MBar1
        '
        Me.MBar1.AutoSize = True
        Me.MBar1.Location = New System.Drawing.Point(16, 26)
        Me.MBar1.Name = "MBar1"
        Me.MBar1.Size = New System.Drawing.Size(38, 12)
        Me.MBar1.TabIndex = 8
        Me.MBar1.Text = "MBar1"
        '
        'MBar0
        '
        Me.MBar0.AutoSize = True
        Me.MBar0.Location = New System.Drawing.Point(16, 13)
        Me.MBar0.Name = "MBar0"
        Me.MBar0.Size = New System.Drawing.Size(38, 12)
        Me.MBar0.TabIndex = 7
        Me.MBar0.Text = "MBar0"
        '
        'MaskPic
        '
        Me.MaskPic.BackColor = System.Drawing.Color.Transparent
        Me.MaskPic.Location = New System.Drawing.Point(325, 332)
        Me.MaskPic.Name = "MaskPic"
        Me.MaskPic.Size = New System.Drawing.Size(30, 30)
        Me.MaskPic.TabIndex = 16
        Me.MaskPic.TabStop = False
        '
        'NSScroll
        '
        Me.NSScroll.Location = New System.Drawing.Point(338, 80)
        Me.NSScroll.Name = "NSScroll"
        Me.NSScroll.Size = New System.Drawing.Size(17, 70)
        Me.NSScroll.TabIndex = 1
        '
        'WEScroll
        '
        Me.WEScroll.Location = New System.Drawing.Point(12, 304)
        Me.WEScroll.Name = "WEScroll"
        Me.WEScroll.Size = New System.Drawing.Size(69, 16)
        Me.WEScroll.TabIndex = 0
        '
        'MainPanel
        '
        Me.MainPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MainPanel.Controls.Add(Me.WEScroll)
        Me.MainPanel.Controls.Add(Me.NSScroll)
        Me.MainPanel.Controls.Add(Me.MaskPic)
        Me.MainPanel.Controls.Add(Me.Paper)
        Me.MainPanel.Location = New System.Drawing.Point(23, 46)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(373, 369)
        Me.MainPanel.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(37, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.TabStop = False
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'PrevWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(548, 465)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ToolBar)
        Me.KeyPreview = True
        Me.Name = "PrevWin"
        Me.Text = "PrevWin"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.mBox.ResumeLayout(False)
        Me.mPopup.ResumeLayout(False)
        Me.Paper.ResumeLayout(False)
        Me.Paper.PerformLayout()
        CType(Me.MaskPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents TBImage As System.Windows.Forms.ImageList
    Friend WithEvents mBox As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mBoxPro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mBoxDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mBar6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mPopup As System.Windows.Forms.ContextMenuStrip

End Class
