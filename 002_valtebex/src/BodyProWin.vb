''' <summary>
''' Dialog that edits the print settings of the active body section,
''' HPTForm.BodySection(pobjHPT.ActiveBodyIndex), together with the device colour mode.
''' BodyProWin_Load sizes and places every control through pclsCONTROL, stacks five setting groups
''' in one rectangle that STree_AfterSelect switches between, and copies the stored values into the
''' controls. The bottom and right margins are computed as paper size minus (.Y + .Cy) and minus (.X
''' + .Cx). Nearly every change handler enables ASetKey, which Load disables last so that its own
''' value loading is not counted as an edit; the margin and column handlers also keep margins and
''' column spacing inside the paper. ASetKey_Click writes the controls back and refreshes the
''' preview, while OkKey_Click writes them, closes the form and refreshes only if Apply was still
''' enabled.
''' </summary>
Public Class BodyProWin
    '行間オプション用の前の値の保存に使用する
    Private mintLFIndex As Integer

    ''' <summary>
    ''' Does its work in a fixed order: build the tree, lay out the controls, load the stored
    ''' values, disable ASetKey, attach the dynamic handlers, attach help, and finally centre over
    ''' pfrmPrevWin. Handlers wired with Handles already fire while values are loaded here, which is
    ''' why ASetKey is reset only after loading.
    ''' </summary>
    Private Sub BodyProWin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objNode As TreeNode
        Dim objControlObj As clsControl
        Dim objFontFamily As System.Drawing.FontFamily
        Dim blnFind As Boolean '検索されたらTrue、そうでなかったらFalse
        Dim intI As Integer 'ループカウント用
        Dim intVersion As Integer
        Dim strMsg As String

        'フォームの設定
        Me.Text = "本文BOXのプロパティ"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = OkKey
        Me.CancelButton = CancelKey
        '設定項目のタイトル
        Label12.Text = "設定項目(&S)"

        '治走用のTreeを初期化した後に生成
        STree.Nodes.Clear()
        ' The node keys YOHAKU, STYLE, SOUSYOKU, DANGUMI and TATEGAKI are the exact strings
        ' STree_AfterSelect matches on, so renaming a key also means changing that Select Case.
        objNode = STree.Nodes.Add("YOHAKU", "余白")
        objNode = STree.Nodes.Add("STYLE", "スタイル")
        objNode.Nodes.Add("SOUSYOKU", "装飾")
        STree.Nodes("STYLE").Expand()
        objNode = STree.Nodes.Add("DANGUMI", "段組み")

        '縦書き対応かチェック
        If pobjHMAPI.Capability = 1 Then
            ' The TATEGAKI node exists only when pobjHMAPI.Capability is 1, so TategakiGroup can
            ' only be reached in that case; the radio buttons are still loaded and enabled or
            ' disabled further down.
            objNode = STree.Nodes.Add("TATEGAKI", "縦書き")
        End If

        'オブジェクト毎に位置・大きさ・ラベル等を設定
        objControlObj = pclsCONTROL
        With objControlObj
            'Treeの設定
            .Move(Label12, 12, 12, -1, -1) '設定項目のラベル
            ' STree goes under Label12 with a gap of a quarter of FORMMARGIN_H, and all later
            ' group and button positions are derived from STree's right edge and height.
            .Move(STree, Label12.Left, Label12.Top + Label12.Height + .FORMMARGIN_H / 4, -1, -1)

            '設定項目用のフレームの設定
            .Move(MarginGroup, STree.Left + STree.Width + .FORMMARGIN_H, STree.Top _
            , 350, STree.Height)
            ' All five setting groups share MarginGroup's rectangle, 350 wide and as tall as
            ' STree, so only the visibility set in STree_AfterSelect decides which one shows.
            .Move(StyleGroup, MarginGroup.Left, MarginGroup.Top, MarginGroup.Width, MarginGroup.Height)
            .Move(SousyokuGroup, MarginGroup.Left, MarginGroup.Top, MarginGroup.Width, MarginGroup.Height)
            .Move(DangumiGroup, MarginGroup.Left, MarginGroup.Top, MarginGroup.Width, MarginGroup.Height)
            .Move(TategakiGroup, MarginGroup.Left, MarginGroup.Top, MarginGroup.Width, MarginGroup.Height)

            '余白設定部
            MarginGroup.Text = "余白"
            Label1.Text = "上(&T):"
            Label2.Text = "下(&B):"
            Label3.Text = "左(&L):"
            Label4.Text = "右(&R):"
            ' The widths are fixed before the Move calls because each field's left edge and the
            ' label centring below are computed from the current widths and heights.
            SizeOpt0.Width = 70
            SizeOpt1.Width = 70
            SizeOpt2.Width = 70
            SizeOpt3.Width = 70

            '上
            .Move(SizeOpt0, Label1.Width + .FORMMARGIN, .FORMMARGIN_H * 3, -1, -1)
            ' Centres the label vertically on its field: with a field 20 high at top 30 and a
            ' label 12 high, the label top is (20 - 12) / 2 + 30 = 34. The same formula is used
            ' for every label and field pair below.
            .Move(Label1, .FORMMARGIN_H, (SizeOpt0.Height - Label1.Height) / 2 + SizeOpt0.Top, -1, -1)

            '下
            .Move(SizeOpt1, Label2.Width + .FORMMARGIN, SizeOpt0.Top + SizeOpt0.Height + .FORMMARGIN, -1, -1)
            .Move(Label2, .FORMMARGIN_H, (SizeOpt1.Height - Label2.Height) / 2 + SizeOpt1.Top, -1, -1)

            ' HeightInfo sits to the right of the bottom field and is centred on the span from
            ' SizeOpt0's top to SizeOpt1's bottom, so it reads as belonging to both the top and
            ' the bottom margin; WidthInfo does the same for the left and right margins.
            .Move(HeightInfo, SizeOpt1.Left + SizeOpt1.Width + .FORMMARGIN_H, (SizeOpt1.Top + SizeOpt1.Height - SizeOpt0.Top - Me.HeightInfo.Height) / 2 + SizeOpt0.Top, -1, -1)

            '左
            .Move(SizeOpt2, Label3.Width + .FORMMARGIN, SizeOpt1.Top + SizeOpt1.Height + .FORMMARGIN, -1, -1)
            .Move(Label3, .FORMMARGIN_H, (SizeOpt2.Height - Label3.Height) / 2 + SizeOpt2.Top, -1, -1)

            '右
            .Move(SizeOpt3, Label4.Width + .FORMMARGIN, SizeOpt2.Top + SizeOpt2.Height + .FORMMARGIN, -1, -1)
            .Move(Label4, .FORMMARGIN_H, (SizeOpt3.Height - Label4.Height) / 2 + SizeOpt3.Top, -1, -1)

            .Move(WidthInfo, SizeOpt3.Left + SizeOpt3.Width + .FORMMARGIN_H, (SizeOpt3.Top + SizeOpt3.Height - SizeOpt2.Top - Me.WidthInfo.Height) / 2 + SizeOpt2.Top, -1, -1)


            'スタイル設定部
            Label10.Text = "フォント(&O):"
            Label5.Text = "行間(&G):"

            '折り返し位置設定部
            OriOpt0.Text = "マージンいっぱいにする"
            OriOpt1.Text = "折り返し文字数を指定:"
            OriOpt2.Text = "秀丸エディタと同じ"
            Frame2.Text = "折り返し文字数(&C)"

            'フォントサイズの設定
            FSize.Minimum = 1
            FSize.Maximum = 100

            FSize.Width = 50
            LineFeed.Width = 70

            ' FSize is right-aligned inside StyleGroup's client area, and FList then stretches
            ' from after Label10 to three FORMMARGIN_H short of FSize, so the font list width
            ' depends on the group width and on FSize's width.
            .Move(FSize, StyleGroup.ClientRectangle.Width - (.FORMMARGIN_H + FSize.Width), .FORMMARGIN_H * 3, -1, -1)
            .Move(FList, Label10.Width + 12, FSize.Top, FSize.Left - (Label10.Width + .FORMMARGIN_H * 3), -1)
            .Move(Label10, .FORMMARGIN_H, (FList.Height - Label10.Height) / 2 + FList.Top, -1, -1)

            '行間の設定の設定
            .Move(LineFeed, FList.Left, FList.Top + FList.Height + .FORMMARGIN_H, -1, -1)
            .Move(Label5, .FORMMARGIN_H, (LineFeed.Height - Label5.Height) / 2 + LineFeed.Top, -1, -1)

            ' Frame2 spans the StyleGroup client width minus FORMMARGIN; its height is set only
            ' after the option buttons inside it are placed.
            .Move(Frame2, .FORMMARGIN_H, LineFeed.Top + LineFeed.Height + .FORMMARGIN, StyleGroup.ClientRectangle.Width - .FORMMARGIN, -1)

            .Move(OriOpt0, .FORMMARGIN_H, .FORMMARGIN_H * 3, -1, -1)
            .Move(OriOpt1, OriOpt0.Left, OriOpt0.Top + OriOpt0.Height + .FORMMARGIN_H, -1, -1)
            .Move(OriSpan, OriOpt1.Left + OriOpt1.Width + .FORMMARGIN_H, (OriOpt1.Height - OriSpan.Height) / 2 + OriOpt1.Top, Frame2.ClientRectangle.Width - 12 - (OriOpt1.Left + OriOpt1.Width + .FORMMARGIN_H), -1)
            ' OriOpt2 repeats the vertical step between OriOpt0 and OriOpt1, so the three options
            ' stay evenly spaced whatever their heights.
            .Move(OriOpt2, OriOpt1.Left, OriOpt1.Top + (OriOpt1.Top - OriOpt0.Top), -1, -1)

            ' Sizes the frame to end FORMMARGIN_H below its last option button.
            Frame2.Height = OriOpt2.Top + OriOpt2.Height + .FORMMARGIN_H

            '装飾設定部
            ColorOpt.Text = "カラー印刷(&R)"
            BackColorOpt.Text = "背景色は白にする(&W)"
            FontStyleOpt.Text = "フォント装飾再現(&D)"
            WSOpt.Text = "編集記号を印刷(&K)"
            PrintFileNameOpt.Text = "本文ＢＯＸ内でファイル名印刷(&F)"
            PrintPageNoOpt.Text = "本文ＢＯＸ内でページ番号印刷(&A)"
            LineNoOpt.Text = "行番号印刷(&N)"

            .Move(ColorOpt, .FORMMARGIN_H, .FORMMARGIN_H * 3, -1, -1)
            .Move(BackColorOpt, ColorOpt.Left, ColorOpt.Top + ColorOpt.Height + .FORMMARGIN_H, -1, -1)
            .Move(FontStyleOpt, ColorOpt.Left, BackColorOpt.Top + BackColorOpt.Height + .FORMMARGIN_H, -1, -1)
            .Move(WSOpt, ColorOpt.Left, FontStyleOpt.Top + FontStyleOpt.Height + .FORMMARGIN_H, -1, -1)
            .Move(PrintFileNameOpt, ColorOpt.Left, WSOpt.Top + WSOpt.Height + .FORMMARGIN_H, -1, -1)
            .Move(PrintPageNoOpt, ColorOpt.Left, PrintFileNameOpt.Top + PrintFileNameOpt.Height + .FORMMARGIN_H, -1, -1)
            .Move(LineNoOpt, ColorOpt.Left, PrintPageNoOpt.Top + PrintPageNoOpt.Height + .FORMMARGIN_H, -1, -1)

            '段組設定部
            Label6.Text = "段落(&E):"
            Label7.Text = "段組間隔(&P):"
            ' The upper bound 4 shown here must match ColsOpt.Maximum, which is set to 4 further
            ' down.
            Label8.Text = "段(1～" & 4 & ")"
            Label9.Text = "mm"

            ColsOpt.Width = 70
            ColSpan.Width = 70

            '段落
            .Move(ColsOpt, Label7.Width + .FORMMARGIN, .FORMMARGIN_H * 3, -1, -1)
            .Move(Label6, .FORMMARGIN_H, (ColsOpt.Height - Label6.Height) / 2 + ColsOpt.Top, -1, -1)
            .Move(Label8, ColsOpt.Left + ColsOpt.Width + .FORMMARGIN_H, Label6.Top, -1, -1)

            '段組間隔
            .Move(ColSpan, ColsOpt.Left, ColsOpt.Top + ColsOpt.Height + .FORMMARGIN_H, -1, -1)
            .Move(Label7, Label6.Left, (ColSpan.Height - Label7.Height) / 2 + ColSpan.Top, -1, -1)
            .Move(Label9, Label8.Left, Label7.Top, -1, -1)

            '縦書き設定部
            TategakiOpt0.Text = "縦書き印刷"
            TategakiOpt1.Text = "横書き印刷"
            TategakiOpt2.Text = "秀丸エディタと同じ"

            .Move(TategakiOpt0, .FORMMARGIN_H, .FORMMARGIN_H * 3, -1, -1)
            .Move(TategakiOpt1, TategakiOpt0.Left, TategakiOpt0.Top + TategakiOpt0.Height + .FORMMARGIN_H, -1, -1)
            .Move(TategakiOpt2, TategakiOpt0.Left, TategakiOpt1.Top + TategakiOpt1.Height + .FORMMARGIN_H, -1, -1)

            'ボタン類
            OkKey.Text = "ＯＫ"
            CancelKey.Text = "キャンセル"
            ASetKey.Text = "適用(&M)"
            HelpKey.Text = "ヘルプ(&H)"
            OkKey.Width = .BUTTONWIDTH
            OkKey.Height = .BUTTONHEIGHT
            CancelKey.Width = .BUTTONWIDTH
            CancelKey.Height = .BUTTONHEIGHT
            ASetKey.Width = .BUTTONWIDTH
            ASetKey.Height = .BUTTONHEIGHT
            HelpKey.Width = .BUTTONWIDTH
            HelpKey.Height = .BUTTONHEIGHT

            'Help右寄せ等の処理
            .Move(HelpKey, MarginGroup.Left + MarginGroup.Width - HelpKey.Width, MarginGroup.Top + MarginGroup.Height + .FORMMARGIN_H, -1, -1)
            .Move(ASetKey, HelpKey.Left - (ASetKey.Width + .FORMMARGIN_H), HelpKey.Top, -1, -1)
            .Move(CancelKey, ASetKey.Left - (CancelKey.Width + .FORMMARGIN_H), HelpKey.Top, -1, -1)
            .Move(OkKey, CancelKey.Left - (OkKey.Width + .FORMMARGIN_H), HelpKey.Top, -1, -1)

            '右下がりだとフォームの幅が狭いので、再設定
            Me.Width = ((MarginGroup.Left + MarginGroup.Width) + .FORMMARGIN) + .FORMMARGIN_H
            Me.Height = ((HelpKey.Top + HelpKey.Height) + .FORMMARGIN) + .FORMMARGIN_H + .GetFormTitleHeight()
        End With

        '初期ノード
        STree.SelectedNode = STree.Nodes("YOHAKU")
        STree.Focus()

        intVersion = 0
        'カラーは対応かチェック
        If HPTForm.DeviceSection.IsColorPrint = True Then
            ColorOpt.Enabled = True
            BackColorOpt.Enabled = True
        Else
            ColorOpt.Enabled = False
            BackColorOpt.Enabled = False
        End If

        'カラーを選択しているかチェック
        If HPTForm.DeviceSection.ColorMode = 1 Then
            ' Changing ColorOpt.Checked here already runs ColorOpt_CheckedChanged, which can force
            ' FontStyleOpt on and write PrintStyle = True into the active section.
            ColorOpt.Checked = True
        Else
            ColorOpt.Checked = False
        End If

        '開始部を設定
        SizeOpt0.Minimum = HPTForm.DeviceSection.MinMarginTopMM
        SizeOpt1.Minimum = HPTForm.DeviceSection.MinMarginBottomMM
        SizeOpt2.Minimum = HPTForm.DeviceSection.MinMarginLeftMM
        SizeOpt3.Minimum = HPTForm.DeviceSection.MinMarginRightMM
        ' Each margin can grow at most to the paper size minus both minimum margins on that axis.
        ' For example, with a paper height of 297 and minimums of 5 at top and bottom, both
        ' vertical fields get a maximum of 287.
        SizeOpt0.Maximum = HPTForm.DeviceSection.PaperHeightMM - (HPTForm.DeviceSection.MinMarginTopMM + HPTForm.DeviceSection.MinMarginBottomMM)
        SizeOpt1.Maximum = HPTForm.DeviceSection.PaperHeightMM - (HPTForm.DeviceSection.MinMarginTopMM + HPTForm.DeviceSection.MinMarginBottomMM)
        SizeOpt2.Maximum = HPTForm.DeviceSection.PaperWidthMM - (HPTForm.DeviceSection.MinMarginLeftMM + HPTForm.DeviceSection.MinMarginRightMM)
        SizeOpt3.Maximum = HPTForm.DeviceSection.PaperWidthMM - (HPTForm.DeviceSection.MinMarginLeftMM + HPTForm.DeviceSection.MinMarginRightMM)

        ColsOpt.Maximum = 4
        ColsOpt.Minimum = 1

        'ActiveBodyUDの値を入れる
        With HPTForm.BodySection(pobjHPT.ActiveBodyIndex)
            ' The SizeOpt ValueChanged handlers are attached only later, so these assignments do
            ' not yet run the margin cross-adjustment in SizeOpt_ValueChanged.
            SizeOpt0.Text = .Y
            ' Bottom margin = paper height - (.Y + .Cy). For example, with a height of 297, .Y of
            ' 20 and .Cy of 262, the field shows 15.
            SizeOpt1.Text = HPTForm.DeviceSection.PaperHeightMM - (.Y + .Cy)
            SizeOpt2.Text = .X
            SizeOpt3.Text = HPTForm.DeviceSection.PaperWidthMM - (.X + .Cx)

            ' These labels show the stored .Cy and .Cx; once a margin changes,
            ' SizeOpt_ValueChanged rewrites them as paper size minus both margins.
            Me.HeightInfo.Text = "(高さ=" & .Cy & "mm)"
            Me.WidthInfo.Text = "(幅=" & .Cx & "mm)"

            '折り返し文字数を設定
            OriSpan.Minimum = 10
            OriSpan.Maximum = 2000

            ' OrikaesiMode 0, 1 and 2 map to OriOpt0, OriOpt1 and OriOpt2; any other value leaves
            ' every option unchecked.
            Select Case .OrikaesiMode
                Case 0
                    OriOpt0.Checked = True
                Case 1
                    OriOpt1.Checked = True
                Case 2
                    OriOpt2.Checked = True
            End Select

            ' OriSpan is editable only in mode 1, but its text is loaded in both branches, so
            ' switching to mode 1 later shows the stored span; the two OLE colour values give the
            ' enabled and disabled backgrounds.
            If .OrikaesiMode = 1 Then
                OriSpan.Enabled = True
                OriSpan.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                OriSpan.Text = .OrikaesiSpan
            Else
                OriSpan.Enabled = False
                OriSpan.BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
                OriSpan.Text = .OrikaesiSpan
            End If

            'カラー設定を無効にする場合は秀丸のカラー設定を有効にする。
            Select Case HPTCode.HPTForm.DeviceSection.ColorMode
                Case 0
                    FontStyleOpt.Enabled = True
                    If .PrintStyle = True Then
                        FontStyleOpt.Checked = True
                    Else
                        FontStyleOpt.Checked = False
                    End If

                Case 1
                    FontStyleOpt.Enabled = False
                    FontStyleOpt.Checked = True
                    ' Writes straight into the stored section during Load, so this stays in effect
                    ' even if the dialog is later cancelled.
                    .PrintStyle = True

            End Select

            '背景の処理
            If .PrintBackColor = True Then
                BackColorOpt.Checked = True
            Else
                BackColorOpt.Checked = False
            End If

            '編集記号の処理
            If .PrintSymbol = True Then
                WSOpt.Checked = True
            Else
                WSOpt.Checked = False
            End If

            '行番号をチェック
            If .PrintLineno = True Then
                LineNoOpt.Checked = True
            Else
                LineNoOpt.Checked = False
            End If

            'ファイル名印刷
            If .PrintFileName = True Then
                PrintFileNameOpt.Checked = True
            Else
                PrintFileNameOpt.Checked = False
            End If

            'ページ番号印刷
            If .PrintPageNo = True Then
                PrintPageNoOpt.Checked = True
            Else
                PrintPageNoOpt.Checked = False
            End If

            'LineFeedのコンボボックス追加部
            Call AddLineFeedItem()


            'LineFeedの設定
            intVersion = pobjHMAPI.HidemaruVersion()
            ' From 410 on, the list has "2/3" and "3/4" at indices 7 and 8, so codes 7 to 9 move
            ' up by two and codes 10 and 11 map to 7 and 8. For example, code 8 ("1.5") selects
            ' index 10, which is "1.5". Codes outside 0 to 11 leave the selection as it was.
            If intVersion >= 410 Then
                Select Case .LineFeed
                    Case 0 To 6
                        LineFeed.SelectedIndex = .LineFeed
                    Case 7 To 9
                        LineFeed.SelectedIndex = .LineFeed + 2
                    Case 10
                        LineFeed.SelectedIndex = 7
                    Case 11
                        LineFeed.SelectedIndex = 8
                    Case Else
                End Select
            Else
                ' Below 410 the list holds only codes 0 to 9 at their own indices; the stored
                ' codes 10 and 11 have no item and fall back to index 0.
                Select Case .LineFeed
                    Case 10, 11
                        LineFeed.SelectedIndex = 0
                    Case Else
                        LineFeed.SelectedIndex = .LineFeed
                End Select
            End If

            ColsOpt.Value = .Column
            ' Clamps the stored spacing into ColSpan's current Minimum..Maximum first, because
            ' NumericUpDown throws when Value is assigned outside that range.
            ColSpan.Value = Math.Min(Math.Max(CDec(.ColumnSpan), ColSpan.Minimum), ColSpan.Maximum)

            'FontSizeの設定
            FSize.Text = .FontSize

            'FontListの設定
            FList.Items.Clear()
            ' Index 0 is a fixed entry in front of every installed font family; if it is chosen,
            ' that entry's text is what the OK and Apply handlers store as FontName.
            FList.Items.Add("(編集中のフォント)")
            intI = 0
            For Each objFontFamily In System.Drawing.FontFamily.Families
                FList.Items.Add(objFontFamily.Name)
            Next objFontFamily

            blnFind = False
            ' Selects the first item whose text equals FontName exactly; if nothing matches, no
            ' selection is made here.
            For intI = 0 To FList.Items.Count - 1
                If FList.Items(intI).ToString() = .FontName Then
                    FList.SelectedIndex = intI
                    Exit For '見つかったらそこで終わり
                End If

            Next intI

            ' Tategaki 0 maps to TategakiOpt2, 1 to TategakiOpt0 and 2 to TategakiOpt1; the OK and
            ' Apply handlers use the reverse of this mapping.
            Select Case .Tategaki
                Case 0
                    TategakiOpt2.Checked = True
                Case 1
                    TategakiOpt0.Checked = True
                Case 2
                    TategakiOpt1.Checked = True
            End Select

            If pobjHMAPI.Capability = 1 Then
                TategakiOpt0.Enabled = True
                TategakiOpt1.Enabled = True
                TategakiOpt2.Enabled = True
            Else
                TategakiOpt0.Enabled = False
                TategakiOpt1.Enabled = False
                TategakiOpt2.Enabled = False
            End If

        End With

        'ASetは変更があるまでFalseにする
        ASetKey.Enabled = False

        'イベントハンドラの組み込み
        '折り返し文字数用
        AddHandler OriOpt0.CheckedChanged, New System.EventHandler(AddressOf Oriopt_CheckedChanged)
        AddHandler OriOpt1.CheckedChanged, New System.EventHandler(AddressOf Oriopt_CheckedChanged)
        AddHandler OriOpt2.CheckedChanged, New System.EventHandler(AddressOf Oriopt_CheckedChanged)

        AddHandler SizeOpt0.ValueChanged, New System.EventHandler(AddressOf SizeOpt_ValueChanged)
        AddHandler SizeOpt1.ValueChanged, New System.EventHandler(AddressOf SizeOpt_ValueChanged)
        AddHandler SizeOpt2.ValueChanged, New System.EventHandler(AddressOf SizeOpt_ValueChanged)
        AddHandler SizeOpt3.ValueChanged, New System.EventHandler(AddressOf SizeOpt_ValueChanged)

        ' Each margin field gets the digit filter, and SizeOpt_KeyPress also enables ASetKey for
        ' accepted digits.
        AddHandler SizeOpt0.KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf SizeOpt_KeyPress)
        AddHandler SizeOpt1.KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf SizeOpt_KeyPress)
        AddHandler SizeOpt2.KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf SizeOpt_KeyPress)
        AddHandler SizeOpt3.KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf SizeOpt_KeyPress)
        AddHandler SizeOpt0.KeyUp, New System.Windows.Forms.KeyEventHandler(AddressOf SizeOpt_KeyUp)
        AddHandler SizeOpt1.KeyUp, New System.Windows.Forms.KeyEventHandler(AddressOf SizeOpt_KeyUp)
        AddHandler SizeOpt2.KeyUp, New System.Windows.Forms.KeyEventHandler(AddressOf SizeOpt_KeyUp)
        AddHandler SizeOpt3.KeyUp, New System.Windows.Forms.KeyEventHandler(AddressOf SizeOpt_KeyUp)

        'HLPヘルプの設定
        HLPCtl.HelpNamespace = pstrHTMLHelpPath

        'ヘルプポップアップの部品をHookしておく
        strMsg = ""
        ' Only the controls hooked here route F1 through RequestPopupHelp; MarginGroup, Frame2,
        ' TategakiGroup and the TategakiOpt buttons get help strings below but are not hooked.
        AddHandler SizeOpt0.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler SizeOpt1.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler SizeOpt2.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler SizeOpt3.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler OriOpt0.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler OriOpt1.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler OriOpt2.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler OriSpan.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler ColorOpt.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler BackColorOpt.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler FontStyleOpt.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler WSOpt.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler PrintFileNameOpt.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler PrintPageNoOpt.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler LineNoOpt.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler LineFeed.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler ColsOpt.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler ColSpan.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler FList.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler FSize.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler ASetKey.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)

        '各オブジェクト(部品)にHelpを設定する
        With Me.HLPCtl
            ' The same text is attached to the group and to each of its fields, so asking for help
            ' on any margin field shows the margin explanation.
            strMsg = "印刷余白を設定します。" _
                        & vbNewLine & "プリンターがサポートしている印刷範囲以上の余白を設定して印刷やプレビューを実行すると警告メッセージが出て自動的に修正するか問い合わせてきます。"
            .SetHelpString(Me.MarginGroup, strMsg)
            .SetHelpString(Me.SizeOpt0, strMsg)
            .SetHelpString(Me.SizeOpt1, strMsg)
            .SetHelpString(Me.SizeOpt2, strMsg)
            .SetHelpString(Me.SizeOpt3, strMsg)

            strMsg = "印刷時の折り返し方法を指定します。" _
                        & vbNewLine & "「文字数を指定」「秀丸エディタと同じ」を選択した場合、用紙に納まらない場合でも自動的に折り返しませんので注意してください。"
            .SetHelpString(Me.Frame2, strMsg)
            .SetHelpString(Me.OriOpt0, strMsg)
            .SetHelpString(Me.OriOpt1, strMsg)
            .SetHelpString(Me.OriOpt2, strMsg)
            .SetHelpString(Me.OriSpan, strMsg)

            .SetHelpString(Me.ColorOpt, "チェックするとカラー対応のプリンターの場合はカラーで印刷されます。")
            .SetHelpString(Me.BackColorOpt, "カラーで印刷する場合秀丸エディタの表示のままに印刷されますので、秀丸エディタの背景色を白以外の以外の色に設定している場合はその色のまま印刷されます。" _
                                            & vbNewLine & "このオプションをチェックすることで秀丸エディタの背景色の設定とは関係なく背景色を白固定で印刷することが出来ます。")
            .SetHelpString(Me.FontStyleOpt, "フォントの装飾もそのままに印刷します。")

            .SetHelpString(Me.WSOpt, "改行マークなどの編集記号などもそのままに印刷されます。")
            .SetHelpString(Me.PrintFileNameOpt, "本文BOX内にファイル名を印刷します。" _
                                                & vbNewLine & "印刷位置は従来のテンプレートを使用しないときと同じ位置です。")
            .SetHelpString(Me.PrintPageNoOpt, "本文BOX内にページ番号印刷します。" _
                                                & vbNewLine & "印刷位置は従来のテンプレートを使用しないときと同じ位置です。")
            .SetHelpString(Me.LineNoOpt, "行番号を印刷します。")
            .SetHelpString(Me.LineFeed, "秀丸エディタの設定にある行間の設定を行うことが出来ます。")
            .SetHelpString(Me.ColsOpt, "段組み数を指定します。１段から4段まで指定可能です。")
            .SetHelpString(Me.ColSpan, "段と段の間隔を指定します。余り大きな値を指定すると正常に印刷されません。")
            strMsg = "本文BOXのフォントを指定します。"
            .SetHelpString(Me.FList, strMsg)
            .SetHelpString(Me.FSize, strMsg)

            strMsg = "印刷する行の方向を設定します。"
            .SetHelpString(Me.TategakiGroup, strMsg)

            strMsg = "秀丸エディタの設定にかかわらず縦書きで印刷を行います。"
            .SetHelpString(Me.TategakiOpt0, strMsg)
            strMsg = "秀丸エディタの設定にかかわらず横書きで印刷を行います。"
            .SetHelpString(Me.TategakiOpt1, strMsg)
            strMsg = "秀丸エディタの設定に従って印刷を行います。"
            .SetHelpString(Me.TategakiOpt2, strMsg)


            .SetHelpString(Me.ASetKey, "ボタンを押すと変更点がプレビューウィンドウに反映されます。")
        End With

        'ダイアログの表示位置を整える
        Me.Left = pfrmPrevWin.Left + (pfrmPrevWin.Width - Me.Width) / 2
        Me.Top = pfrmPrevWin.Top + (pfrmPrevWin.Height - Me.Height) / 2
    End Sub


    ''' <summary>
    ''' Shows the control's HLPCtl string as a popup through pobjMF and marks the event handled so
    ''' no further help processing runs; a control with an empty string instead opens the dialog's
    ''' HTML help topic.
    ''' </summary>
    Private Sub RequestPopupHelp(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        Dim strMsg As String

        strMsg = Me.HLPCtl.GetHelpString(CType(sender, System.Windows.Forms.Control))

        If strMsg <> "" Then
            pobjMF.ShowPopupHelp(CType(sender, System.Windows.Forms.Control), strMsg)
            hlpevent.Handled = True
        Else
            Help.ShowHelp(sender, pstrHTMLHelpPath, HelpNavigator.Topic, "/html/HELPC_BODYPRO.html")
        End If

    End Sub


    ''' <summary>
    ''' Fills LineFeed in display order; the "2/3" and "3/4" entries sit between "1/2" and "1" only
    ''' when HidemaruVersion returns 410 or more, which is why item indices differ from stored
    ''' codes.
    ''' </summary>
    Private Sub AddLineFeedItem()

        Dim intVersion As Integer
        Dim objCombo As ComboBox

        intVersion = pobjHMAPI.HidemaruVersion()

        objCombo = Me.LineFeed
        With objCombo.Items
            .Clear()
            .Add("0")
            .Add("1/10")
            .Add("1/8")
            .Add("1/6")
            .Add("1/4")
            .Add("1/3")
            .Add("1/2")

            If intVersion >= 410 Then
                .Add("2/3")
                .Add("3/4")
            End If

            .Add("1")
            .Add("1.5")
            .Add("2")
        End With
    End Sub


    '結局設定せず、ウィンドウを閉じる。
    Private Sub CancelKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey.Click
        ' Closes without writing the controls back; anything already stored by ASetKey_Click, or
        ' by ColorOpt_CheckedChanged and the Load code setting PrintStyle, stays in place.
        Me.Close()

    End Sub


#Region "ASetKey.Click()などの一覧"
    ''' <summary>
    ''' Writes the dialog state into the active body section and refreshes the preview, then
    ''' disables itself until the next edit; how much is written depends on the active index.
    ''' </summary>
    Private Sub ASetKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ASetKey.Click
        Dim intIndex As Integer


        intIndex = pobjHPT.ActiveBodyIndex
        With HPTCode.HPTForm.BodySection(intIndex)
            ' Only for index 1 are all settings written, including the device-wide ColorMode.
            If intIndex = 1 Then
                'intIndex=1の場合はカレント以外を選択
                .Y = CInt(SizeOpt0.Value)
                ' .Cy is paper height minus the new .Y and the bottom margin: with 297, top 20 and
                ' bottom 15, .Y = 20 and .Cy = 262; .Cx is computed the same way from the width.
                .Cy = (HPTCode.HPTForm.DeviceSection.PaperHeightMM) - (.Y + CInt(SizeOpt1.Value))
                .X = CInt(SizeOpt2.Value)
                .Cx = (HPTCode.HPTForm.DeviceSection.PaperWidthMM) - (.X + CInt(SizeOpt3.Value))
                'カラー効果の設定
                If ColorOpt.CheckState = CheckState.Checked Then
                    HPTCode.HPTForm.DeviceSection.ColorMode = 1
                Else
                    HPTCode.HPTForm.DeviceSection.ColorMode = 0
                End If

                'スタイルの印刷をチェック
                If FontStyleOpt.CheckState = CheckState.Checked Then
                    .PrintStyle = True
                Else
                    .PrintStyle = False
                End If

                'スタイルの印刷をチェック
                If BackColorOpt.CheckState = CheckState.Checked Then
                    .PrintBackColor = True
                Else
                    .PrintBackColor = False
                End If

                'wsの印刷をチェック
                If WSOpt.CheckState = CheckState.Checked Then
                    .PrintSymbol = True
                Else
                    .PrintSymbol = False
                End If

                'lineの印刷をチェック
                If LineNoOpt.CheckState = CheckState.Checked Then
                    .PrintLineno = True
                Else
                    .PrintLineno = False
                End If

                'ファイル名の印刷をチェック
                If PrintFileNameOpt.CheckState = CheckState.Checked Then
                    .PrintFileName = True
                Else
                    .PrintFileName = False
                End If

                'ページ番号の印刷をチェック
                If PrintPageNoOpt.CheckState = CheckState.Checked Then
                    .PrintPageNo = True
                Else
                    .PrintPageNo = False
                End If


                'LineFeedの設定
                .LineFeed = Array.IndexOf(New String() {"0", "1/10", "1/8", "1/6", "1/4", "1/3", "1/2", "1", "1.5", "2", "2/3", "3/4"}, LineFeed.Text)

                .FontName = FList.Text
                .FontSize = FSize.Value
                .Column = ColsOpt.Value
                .ColumnSpan = ColSpan.Value

                '折り返し文字数
                If OriOpt0.Checked Then
                    .OrikaesiMode = 0
                ElseIf OriOpt1.Checked Then
                    .OrikaesiMode = 1
                    ' The span is stored only in mode 1; the other modes keep the previous span.
                    .OrikaesiSpan = OriSpan.Value
                ElseIf OriOpt2.Checked Then
                    .OrikaesiMode = 2
                End If

                '縦書きの設定
                If TategakiOpt0.Checked Then
                    .Tategaki = 1
                ElseIf TategakiOpt1.Checked Then
                    .Tategaki = 2
                ElseIf TategakiOpt2.Checked Then
                    .Tategaki = 0
                End If

            Else
                ' For any other index only .Y and .X are taken from the top and left fields; .Cy,
                ' .Cx and all other settings keep their stored values.
                .Y = CInt(SizeOpt0.Value)
                .X = CInt(SizeOpt2.Value)

            End If

        End With

        ' Disabling ASetKey after the write marks the current controls as applied, which
        ' OkKey_Click later reads to decide whether to refresh.
        pobjHPT.RefreshPreview()
        ASetKey.Enabled = False
    End Sub

    Private Sub BackColorOpt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackColorOpt.CheckStateChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Accepts only character codes 48 to 57, the ASCII digits; any other character is marked
    ''' handled so it is not inserted.
    ''' </summary>
    Private Sub ColsOpt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ColsOpt.KeyPress
        Dim intKey As Integer

        intKey = Asc(e.KeyChar)

        If (intKey >= 48 And intKey <= 57) Then

        Else
            e.Handled = True

        End If

    End Sub

    ''' <summary>
    ''' Pulls the column count back into 1..4 after a key is released.
    ''' </summary>
    Private Sub ColsOpt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ColsOpt.KeyUp

        If ColsOpt.Value > ColsOpt.Maximum Then
            ColsOpt.Value = ColsOpt.Maximum
        ElseIf ColsOpt.Value < ColsOpt.Minimum Then
            ColsOpt.Value = ColsOpt.Minimum
        End If

    End Sub

    ''' <summary>
    ''' Caps ColSpan.Maximum from the printable width so every column keeps at least 20 mm, and
    ''' lowers ColSpan.Value when it exceeds the new cap; for 1 or 4 columns the maximum is left as
    ''' it was.
    ''' </summary>
    Private Sub ColsOpt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColsOpt.ValueChanged
        Dim intWork As Integer


        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If

        ' Printable width is paper width minus the left and right margins. For example, 210 - (20
        ' + 20) = 170, which for 2 columns gives a maximum of 170 - 40 = 130 and for 3 columns
        ' (170 - 60) / 2 = 55.
        intWork = HPTCode.HPTForm.DeviceSection.PaperWidthMM - (CInt(SizeOpt2.Value) + CInt(SizeOpt3.Value))

        Select Case CInt(ColsOpt.Value)
            Case 2   'colsopt.value =2
                ColSpan.Maximum = intWork - 40
                If CInt(ColSpan.Value) > ColSpan.Maximum Then
                    ColSpan.Value = CInt(ColSpan.Maximum)
                End If

            Case 3 'colsopt.value =3
                ColSpan.Maximum = (intWork - 60) / 2
                If CInt(ColSpan.Value) > ColSpan.Maximum Then
                    ColSpan.Value = CInt(ColSpan.Maximum)

                End If

        End Select


    End Sub

    Private Sub ColSpan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ColSpan.KeyPress
        Dim intKey As Integer

        intKey = Asc(e.KeyChar)

        If (intKey >= 48 And intKey <= 57) Then

        Else
            e.Handled = True

        End If

    End Sub

    ''' <summary>
    ''' When focus leaves ColSpan, checks the per-column share, which is the width left after the
    ''' gaps divided by the column count. If that share falls below 20 mm, the spacing is replaced
    ''' by the largest value that keeps exactly 20. For example, with 4 columns and width 170, a
    ''' spacing of 31 gives (170 - 93) / 4 = 19.25, so the spacing becomes (170 - 80) / 3 = 30.
    ''' </summary>
    Private Sub ColSpan_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ColSpan.Validating
        Dim blnCancel As Boolean
        Dim intWork As Integer


        ' e.Cancel is read and written back unchanged, so this handler corrects the value but
        ' never keeps focus in ColSpan.
        blnCancel = e.Cancel
        '段数ごとの判定処理
        intWork = HPTCode.HPTForm.DeviceSection.PaperWidthMM - (SizeOpt2.Value + SizeOpt3.Value)

        Select Case ColsOpt.Value
            Case 2 'colsopt.value =2
                If 20 > ((intWork - ColSpan.Value) / 2) Then
                    ColSpan.Value = intWork - 40
                End If

            Case 3 'colsopt.value =3
                If 20 > ((intWork - (ColSpan.Value * 2)) / 3) Then
                    ColSpan.Value = (intWork - 60) / 2
                End If

            Case 4 'colsopt.value =4
                If 20 > ((intWork - (ColSpan.Value * 3)) / 4) Then
                    ColSpan.Value = (intWork - 80) / 3
                End If
        End Select


        e.Cancel = blnCancel
    End Sub

    Private Sub ColSpan_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColSpan.ValueChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If

    End Sub

    Private Sub FList_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FList.TextChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    Private Sub FSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FSize.KeyPress
        Dim intKey As Integer

        intKey = Asc(e.KeyChar)

        If (intKey >= 48 And intKey <= 57) Then

        Else
            e.Handled = True

        End If

    End Sub

    Private Sub FSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FSize.ValueChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True

        End If

    End Sub

    Private Sub FontStyleOpt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontStyleOpt.CheckStateChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    Private Sub HelpKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpKey.Click
        'ヘルプ処理
        Help.ShowHelp(sender, pstrHTMLHelpPath, HelpNavigator.Topic, "/html/HELPC_BODYPRO.html")
    End Sub


    ''' <summary>
    ''' Records the index on entry so that LineFeed_SelectedIndexChanged can tell a real change from
    ''' a reselection of the same item.
    ''' </summary>
    Private Sub LineFeed_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LineFeed.GotFocus
        mintLFIndex = LineFeed.SelectedIndex
    End Sub

    Private Sub LineFeed_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LineFeed.SelectedIndexChanged
        ' Enables ASetKey only when the index differs from the last recorded one, and then updates
        ' the record.
        If mintLFIndex <> LineFeed.SelectedIndex Then
            mintLFIndex = LineFeed.SelectedIndex
            If ASetKey.Enabled = False Then
                ASetKey.Enabled = True
            End If
        End If
    End Sub

    Private Sub LineNoOpt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LineNoOpt.CheckStateChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Shared by OriOpt0 to OriOpt2 and raised for both the button being unchecked and the one
    ''' being checked. It switches on the sender's name, not its Checked state, to make OriSpan
    ''' editable only for OriOpt1.
    ''' </summary>
    Private Sub Oriopt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objRadio As RadioButton

        If TypeOf sender Is RadioButton Then
            objRadio = CType(sender, RadioButton)

            If ASetKey.Enabled = False Then
                ASetKey.Enabled = True
            End If

            Select Case objRadio.Name
                Case "OriOpt0"
                    OriSpan.Enabled = False
                    ' The disabled look borrows Frame2's background and the enabled look borrows
                    ' SizeOpt0's, instead of the fixed OLE colours used in Load.
                    OriSpan.BackColor = Frame2.BackColor
                Case "OriOpt1"
                    OriSpan.Enabled = True
                    OriSpan.BackColor = SizeOpt0.BackColor
                Case "OriOpt2"
                    OriSpan.Enabled = False
                    OriSpan.BackColor = Frame2.BackColor
            End Select
        End If

    End Sub

    Private Sub OriSpan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles OriSpan.KeyPress
        Dim intKey As Integer

        intKey = Asc(e.KeyChar)

        If (intKey >= 48 And intKey <= 57) Then

        Else
            e.Handled = True

        End If

    End Sub

    Private Sub OriSpan_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OriSpan.ValueChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    Private Sub PrintFileNameOpt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintFileNameOpt.CheckedChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    Private Sub PrintPageNoOpt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintPageNoOpt.CheckedChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Shared by the four margin fields. It keeps the two margins on one axis from exceeding the
    ''' paper, narrows each field's Maximum to its value plus the remaining room, and refreshes
    ''' HeightInfo or WidthInfo.
    ''' </summary>
    Private Sub SizeOpt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objNumeric As NumericUpDown
        Dim intWork As Integer

        If TypeOf sender Is NumericUpDown Then
            objNumeric = CType(sender, NumericUpDown)

            If ASetKey.Enabled = False Then
                ASetKey.Enabled = True
            End If

            If objNumeric.Value > objNumeric.Maximum Then
                objNumeric.Value = objNumeric.Maximum
            End If

            Select Case objNumeric.Name
                Case "SizeOpt0", "SizeOpt1"
                    ' Remaining height is paper height minus top and bottom. For example, 297 -
                    ' (150 + 160) = -13; if the top field changed, the bottom becomes 147 and the
                    ' remaining room is treated as 0.
                    intWork = HPTCode.HPTForm.DeviceSection.PaperHeightMM - (SizeOpt0.Value + SizeOpt1.Value)

                    If intWork <= 0 Then
                        If objNumeric.Name = "SizeOpt0" Then
                            ' Changing the other field raises this handler again for that field,
                            ' which recomputes with the corrected pair and finds no further
                            ' overlap.
                            SizeOpt1.Value = SizeOpt1.Value + intWork
                            intWork = 0
                        Else
                            SizeOpt0.Value = SizeOpt0.Value + intWork
                            intWork = 0
                        End If
                    End If
                    ' Each maximum is the field's value plus the shared remainder: with 297, top
                    ' 20 and bottom 15, the remainder is 262, so the maxima are 282 and 277 and
                    ' either margin can use up at most the 262 still free.
                    SizeOpt0.Maximum = SizeOpt0.Value + intWork
                    SizeOpt1.Maximum = SizeOpt1.Value + intWork

                    Me.HeightInfo.Text = "(高さ=" & intWork & "mm)"

                Case "SizeOpt2", "SizeOpt3"
                    intWork = HPTCode.HPTForm.DeviceSection.PaperWidthMM - (SizeOpt2.Value + SizeOpt3.Value)

                    If intWork <= 0 Then
                        If objNumeric.Name = "SizeOpt2" Then
                            SizeOpt3.Value = SizeOpt3.Value + intWork
                            intWork = 0
                        Else
                            SizeOpt2.Value = SizeOpt2.Value + intWork
                            intWork = 0
                        End If
                    End If
                    SizeOpt2.Maximum = SizeOpt2.Value + intWork
                    SizeOpt3.Maximum = SizeOpt3.Value + intWork

                    Me.WidthInfo.Text = "(幅=" & intWork & "mm)"

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Same digit filter as the other fields, and it also enables ASetKey as soon as a digit is
    ''' typed, before ValueChanged fires.
    ''' </summary>
    Private Sub SizeOpt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim objNumeric As NumericUpDown
        Dim intKey As Integer


        If TypeOf sender Is NumericUpDown Then
            objNumeric = CType(sender, NumericUpDown)

            intKey = Asc(e.KeyChar)

            If (intKey >= 48 And intKey <= 57) Then
                If ASetKey.Enabled = False Then
                    ASetKey.Enabled = True
                End If
            Else
                e.Handled = True


            End If

        End If


    End Sub

    Private Sub SizeOpt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)


    End Sub


    Private Sub WSOpt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WSOpt.CheckedChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Writes every setting into the active section whatever the index, closes the dialog, and
    ''' refreshes the preview only if there were edits not yet applied.
    ''' </summary>
    Private Sub OkKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkKey.Click
        Dim blnApply As Boolean
        Dim intIndex As Integer
        Dim strWork As String


        ' Read before anything is written: an enabled ASetKey means the controls hold edits that
        ' ASetKey_Click has not yet pushed to the preview.
        blnApply = False
        If ASetKey.Enabled = True Then blnApply = True


        intIndex = pobjHPT.ActiveBodyIndex
        With HPTCode.HPTForm.BodySection(intIndex)
            ' .Cy and .Cx are derived exactly as in ASetKey_Click, paper size minus position and
            ' the opposite margin.
            .Y = SizeOpt0.Value
            .Cy = (HPTCode.HPTForm.DeviceSection.PaperHeightMM) - (.Y + SizeOpt1.Value)
            .X = SizeOpt2.Value
            .Cx = (HPTCode.HPTForm.DeviceSection.PaperWidthMM) - (.X + SizeOpt3.Value)

            'カラー効果の設定
            If ColorOpt.CheckState = CheckState.Checked Then
                HPTCode.HPTForm.DeviceSection.ColorMode = 1
            Else
                HPTCode.HPTForm.DeviceSection.ColorMode = 0
            End If

            'スタイルの印刷をチェック
            If FontStyleOpt.CheckState = CheckState.Checked Then
                .PrintStyle = True
            Else
                .PrintStyle = False
            End If

            'スタイルの印刷をチェック
            If BackColorOpt.CheckState = CheckState.Checked Then
                .PrintBackColor = True
            Else
                .PrintBackColor = False
            End If

            'wsの印刷をチェック
            If WSOpt.CheckState = CheckState.Checked Then
                .PrintSymbol = True
            Else
                .PrintSymbol = False
            End If

            'lineの印刷をチェック
            If LineNoOpt.CheckState = CheckState.Checked Then
                .PrintLineno = True
            Else
                .PrintLineno = False
            End If

            'ファイル名の印刷をチェック
            If PrintFileNameOpt.CheckState = CheckState.Checked Then
                .PrintFileName = True
            Else
                .PrintFileName = False
            End If

            'ページ番号の印刷をチェック
            If PrintPageNoOpt.CheckState = CheckState.Checked Then
                .PrintPageNo = True
            Else
                .PrintPageNo = False
            End If


            'LineFeedの設定
            strWork = LineFeed.Text
            ' Converts the shown text to the same stored codes as the array in ASetKey_Click; text
            ' that matches no case leaves .LineFeed unchanged.
            Select Case strWork
                Case "0"

                    .LineFeed = 0

                Case "1/10"

                    .LineFeed = 1

                Case "1/8"

                    .LineFeed = 2

                Case "1/6"

                    .LineFeed = 3

                Case "1/4"

                    .LineFeed = 4

                Case "1/3"

                    .LineFeed = 5

                Case "1/2"

                    .LineFeed = 6

                Case "1"

                    .LineFeed = 7

                Case "1.5"

                    .LineFeed = 8

                Case "2"

                    .LineFeed = 9

                Case "2/3"

                    .LineFeed = 10

                Case "3/4"

                    .LineFeed = 11

            End Select

            .FontName = FList.Text
            .FontSize = FSize.Value
            .Column = ColsOpt.Value
            .ColumnSpan = ColSpan.Value

            '折り返し文字数
            If OriOpt0.Checked Then
                .OrikaesiMode = 0
            ElseIf OriOpt1.Checked Then
                .OrikaesiMode = 1
                ' As in ASetKey_Click, the span is stored only when mode 1 is chosen.
                .OrikaesiSpan = OriSpan.Value
            ElseIf OriOpt2.Checked Then
                .OrikaesiMode = 2
            End If

            '縦書きの設定
            If TategakiOpt0.Checked Then
                .Tategaki = 1
            ElseIf TategakiOpt1.Checked Then
                .Tategaki = 2
            ElseIf TategakiOpt2.Checked Then
                .Tategaki = 0
            End If

        End With

        ' The form is closed before the preview refresh, so the refresh runs after the dialog is
        ' gone.
        Me.Close()

        '未適用の値が存在している場合書き換えを行う
        If blnApply = True Then
            pobjHPT.RefreshPreview()
        End If

    End Sub

    ''' <summary>
    ''' Clamps only SizeOpt0 into its Minimum..Maximum once validation has passed; the other margin
    ''' fields are kept in range by SizeOpt_ValueChanged.
    ''' </summary>
    Private Sub SizeOpt0_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SizeOpt0.Validated
        Dim objNumeric As NumericUpDown


        If TypeOf sender Is NumericUpDown Then
            objNumeric = CType(sender, NumericUpDown)

            If objNumeric.Value > objNumeric.Maximum Then
                objNumeric.Value = objNumeric.Maximum
            ElseIf objNumeric.Value < objNumeric.Minimum Then
                objNumeric.Value = objNumeric.Minimum
            End If
        End If

    End Sub


    ''' <summary>
    ''' Shows exactly the group whose node was selected and hides the other four; since the groups
    ''' overlap, a node name not listed here would leave the previous group showing.
    ''' </summary>
    Private Sub STree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles STree.AfterSelect
        Select Case e.Node.Name
            Case "YOHAKU"
                MarginGroup.Visible = True
                StyleGroup.Visible = False
                SousyokuGroup.Visible = False
                DangumiGroup.Visible = False
                TategakiGroup.Visible = False
            Case "STYLE"
                MarginGroup.Visible = False
                StyleGroup.Visible = True
                SousyokuGroup.Visible = False
                DangumiGroup.Visible = False
                TategakiGroup.Visible = False
            Case "SOUSYOKU"
                MarginGroup.Visible = False
                StyleGroup.Visible = False
                SousyokuGroup.Visible = True
                DangumiGroup.Visible = False
                TategakiGroup.Visible = False
            Case "DANGUMI"
                MarginGroup.Visible = False
                StyleGroup.Visible = False
                SousyokuGroup.Visible = False
                DangumiGroup.Visible = True
                TategakiGroup.Visible = False
            Case "TATEGAKI"
                MarginGroup.Visible = False
                StyleGroup.Visible = False
                SousyokuGroup.Visible = False
                DangumiGroup.Visible = False
                TategakiGroup.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' FSize.KeyPress is also handled by FSize_KeyPress, so both run for each key; this one
    ''' additionally enables ASetKey when a digit is typed.
    ''' </summary>
    Private Sub FSize_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FSize.KeyPress
        Dim intKey As Integer

        intKey = Asc(e.KeyChar)

        If (intKey >= 48 And intKey <= 57) Then
            If ASetKey.Enabled = False Then
                ASetKey.Enabled = True
            End If

        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Runs alongside FSize_ValueChanged for the same event, and both only enable ASetKey.
    ''' </summary>
    Private Sub FSize_ValueChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles FSize.ValueChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    Private Sub ColorOpt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorOpt.CheckStateChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Colour printing forces style printing on: checking ColorOpt disables FontStyleOpt, checks it
    ''' and writes PrintStyle = True into the active section at once. Unchecking restores the
    ''' checkbox from the stored PrintStyle, which is therefore still True if colour was checked
    ''' earlier while the dialog was open.
    ''' </summary>
    Private Sub ColorOpt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorOpt.CheckedChanged
        With HPTCode.HPTForm
            If ColorOpt.Checked = True Then
                FontStyleOpt.Enabled = False
                FontStyleOpt.Checked = True
                .BodySection(pobjHPT.ActiveBodyIndex).PrintStyle = True
            Else
                FontStyleOpt.Enabled = True
                If .BodySection(pobjHPT.ActiveBodyIndex).PrintStyle = True Then
                    FontStyleOpt.Checked = True
                Else
                    FontStyleOpt.Checked = False
                End If

            End If
        End With
    End Sub

    ''' <summary>
    ''' Each Tategaki option only marks an edit; the chosen direction is read from the checked
    ''' button when OK or Apply runs.
    ''' </summary>
    Private Sub TategakiOpt0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TategakiOpt0.CheckedChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True

        End If
    End Sub

    Private Sub TategakiOpt1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TategakiOpt1.CheckedChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True

        End If
    End Sub

    Private Sub TategakiOpt2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TategakiOpt2.CheckedChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True

        End If
    End Sub
End Class
