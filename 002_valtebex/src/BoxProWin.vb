''' <summary>
''' Edits the properties of one box in the print template: position and size in millimetres,
''' background, frame, font, alignment and text content. Load first positions and captions the
''' controls, each computed from its neighbours. It then fills the fixed lists and range limits and
''' copies the record HPTForm.BoxSection(pobjHPT.ActiveBoxIndex) into the controls. The change
''' handlers enable the Apply button, and that Enabled state serves as the dialog's unsaved-changes
''' flag. Apply and OK write the controls back into the same record through the same mapping. Apply
''' then refreshes the preview and disables itself, while OK closes the dialog and refreshes only if
''' Apply was still enabled.
''' </summary>
Public Class BoxProWin
    ''' <summary>
    ''' Runs after the window has closed and clears the shared variable pfrmBoxProWin, so it no
    ''' longer refers to this closed instance.
    ''' </summary>
    Private Sub BoxProWin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        pfrmBoxProWin = Nothing
    End Sub
    ''' <summary>
    ''' Builds the dialog at load time in three stages. It positions and captions the controls,
    ''' fills the fixed lists and range limits, then copies the active box record into the controls
    ''' and wires the remaining handlers. The order matters: positions depend on sizes set earlier,
    ''' and the record's list indices can only be selected once the lists hold their items.
    ''' </summary>
    Private Sub BoxProWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A failing statement jumps to ERROR_, which logs the error and resumes at the following
        ' statement. One bad stored value, for example an Align of 5 that the three-item AlignList
        ' rejects, therefore skips only that assignment and the rest of the dialog still loads.
        On Error GoTo ERROR_

        ' The CHECK markers written to the log bracket each loading stage, so a logged error can
        ' be placed between two markers.
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK1)")
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = Me.OkKey
        Me.CancelButton = Me.CancelKey
        ' pclsCONTROL supplies the margins FORMMARGIN, FORMMARGIN_H and FORMMARGIN_W, the button
        ' size constants, and the Move helper, which takes a control followed by left, top, width
        ' and height.
        With pclsCONTROL
            Label1.Text = "左:"
            Label2.Text = "上:"
            Label3.Text = "幅:"
            Label4.Text = "高さ:"
            Frame1.Text = "サイズ [mm] (&M)"
            ' The four spinners get one fixed width so they line up as a single column.
            SizeOpt0.Width = 70
            SizeOpt1.Width = 70
            SizeOpt2.Width = 70
            SizeOpt3.Width = 70
            ' Centres the label vertically on the first spinner by offsetting its top by half the
            ' height difference. With a spinner 21 high and a label 12 high the offset is (21 -
            ' 12) / 2 = 4.5, which CInt rounds to 4.
            .Move(Label1, .FORMMARGIN, CInt(.FORMMARGIN_W + (SizeOpt0.Height - Label1.Height) / 2), -1, -1)
            ' All four spinners start at a left edge computed from Label4's width. Label1 to
            ' Label3 therefore fit in front of them only while none of them is wider than Label4.
            .Move(SizeOpt0, Label1.Left + Label4.Width + .FORMMARGIN_H, .FORMMARGIN_W, -1, -1)
            SizeOpt1.Left = SizeOpt0.Left
            ' Each following spinner sits 6 units below the previous one, and its label is centred
            ' on it with the same half-difference rule used for Label1.
            SizeOpt1.Top = CInt(SizeOpt0.Top + SizeOpt0.Height + 6)
            Label2.Left = Label1.Left
            Label2.Top = CInt(SizeOpt1.Top + (SizeOpt1.Height - Label2.Height) / 2)
            SizeOpt2.Left = SizeOpt0.Left
            SizeOpt2.Top = CInt(SizeOpt1.Top + SizeOpt1.Height + 6)
            Label3.Left = Label1.Left
            Label3.Top = CInt(SizeOpt2.Top + (SizeOpt2.Height - Label3.Height) / 2)
            SizeOpt3.Left = SizeOpt0.Left
            SizeOpt3.Top = CInt(SizeOpt2.Top + SizeOpt2.Height + 6)
            Label4.Left = Label1.Left
            Label4.Top = CInt(SizeOpt3.Top + (SizeOpt3.Height - Label4.Height) / 2)
            ' Sizes Frame1 to enclose the spinner column: its right edge is one FORMMARGIN past
            ' the spinners' right edge, and its bottom is one FORMMARGIN below SizeOpt3.
            .Move(Frame1, .FORMMARGIN, .FORMMARGIN, SizeOpt0.Left + SizeOpt0.Width + .FORMMARGIN, SizeOpt3.Top + SizeOpt3.Height + .FORMMARGIN)

            TransOpt.Text = "背景を透明にする(&T)"
            Label5.Text = "背景色(&C):"
            FrameOpt.Text = "枠を表示する(&V)"
            Label6.Text = "枠のサイズ(&G):"
            Label7.Text = "枠の色(&D):"
            Frame2.Text = "スタイル"
            ' Background row: the transparency check box is centred on the colour box's height,
            ' and the colour box starts after TransOpt's width plus a FORMMARGIN_H gap.
            .Move(TransOpt, .FORMMARGIN, CInt(.FORMMARGIN_W + (BGColor.Height - TransOpt.Height) / 2), -1, -1)
            .Move(BGColor, TransOpt.Left + TransOpt.Width + .FORMMARGIN_H, .FORMMARGIN_W, 60, -1)
            Label5.Left = CInt(TransOpt.Left + TransOpt.Width + 6)
            Label5.Top = CInt(BGColor.Top + (BGColor.Height - Label5.Height) / 2)
            ' The colour picker button sits 6 units right of its text box with the same top; CKey2
            ' and CKey3 follow the same pattern below.
            CKey1.Left = CInt(BGColor.Left + BGColor.Width + 6)
            CKey1.Top = BGColor.Top
            Frame6.Left = TransOpt.Left
            ' Frame6 holds the frame settings and starts one row below the background colour box;
            ' its size is set only after the controls in it are placed.
            Frame6.Top = CInt(BGColor.Top + BGColor.Height + 6)

            .Move(FrameOpt, .FORMMARGIN, 0, -1, -1)
            ' The frame row repeats the label-beside-field pattern. Label6 is centred on
            ' FrameSize, Label7 shares Label6's top, and FrameColor and CKey2 follow with 6-unit
            ' gaps.
            .Move(Label6, .FORMMARGIN, CInt(.FORMMARGIN_W + (FrameSize.Height - Label6.Height) / 2), -1, -1)
            .Move(FrameSize, Label6.Left + Label6.Width + .FORMMARGIN_H, .FORMMARGIN_W, 50, -1)
            Label7.Left = CInt(FrameSize.Left + FrameSize.Width + 6)
            Label7.Top = Label6.Top
            FrameColor.Width = 60
            FrameColor.Left = CInt(Label7.Left + Label7.Width + 6)
            FrameColor.Top = FrameSize.Top
            CKey2.Left = CInt(FrameColor.Left + FrameColor.Width + 6)
            CKey2.Top = FrameColor.Top
            ' Frame6 is sized from CKey2, the right-most and lowest control of the frame row, with
            ' 12 units added to its right and bottom edges.
            Frame6.Width = CKey2.Left + CKey2.Width + 12
            Frame6.Height = CKey2.Top + CKey2.Height + 12
            ' Frame2 sits to the right of Frame1 with the same top and height, and is wide enough
            ' for Frame6 plus a margin, so the two frames form one row.
            .Move(Frame2, Frame1.Left + Frame1.Width + .FORMMARGIN_H, Frame1.Top, _
                  Frame6.Left + Frame6.Width + .FORMMARGIN, Frame1.Height)

            Frame5.Text = "フォント(&F)"
            Label8.Text = "色:"
            Label9.Text = "スタイル:"
            Label16.Text = "文字セット:"
            FontExOpt.Text = "本文と同じ方法で描画する"
            ' The font frame sits directly below both frames and spans the combined width of
            ' Frame1, Frame2 and the gap between them.
            .Move(Frame5, Frame1.Left, Frame1.Top + Frame1.Height + .FORMMARGIN_H, Frame1.Width + Frame2.Width + .FORMMARGIN_H, -1)
            FontCharSetOpt.Width = 50
            ' The top font row is laid out from right to left. The character-set box is pinned to
            ' the frame's right edge, then Label16 and FSize are placed, and FList takes what is
            ' left. In a client width of 400 with a 50-wide box and a FORMMARGIN of 8, the box
            ' starts at 400 - (50 + 8) = 342.
            .Move(FontCharSetOpt, Frame5.ClientRectangle.Width - (FontCharSetOpt.Width + .FORMMARGIN), .FORMMARGIN_W, -1, -1)
            .Move(Label16, FontCharSetOpt.Left - (Label16.Width + .FORMMARGIN_H), CInt((FontCharSetOpt.Height - Label16.Height) / 2 + FontCharSetOpt.Top), -1, -1)
            FSize.Width = 50
            .Move(FSize, Label16.Left - (FSize.Width + .FORMMARGIN_H), FontCharSetOpt.Top, -1, -1)
            ' FList takes the width left of FSize, less one FORMMARGIN on its left and one
            ' FORMMARGIN_H gap before FSize.
            .Move(FList, .FORMMARGIN, FSize.Top, FSize.Left - (.FORMMARGIN + .FORMMARGIN_H), -1)
            ' FSList is indented by Label9's width so the style label fits in front of it, and its
            ' width is reduced by the same amount so it ends exactly where FList ends.
            .Move(FSList, FList.Left + Label9.Width + .FORMMARGIN_H, FList.Top + FList.Height + .FORMMARGIN_H, FList.Width - (Label9.Width + .FORMMARGIN_H), -1)
            .Move(Label9, .FORMMARGIN, CInt((FSList.Height - Label9.Height) / 2 + FSList.Top), -1, -1)
            .Move(Label8, FSList.Left + FSList.Width + .FORMMARGIN_H, Label9.Top, -1, -1)
            FColor.Width = 60
            .Move(FColor, Label8.Left + Label8.Width + .FORMMARGIN_H, FSList.Top, -1, -1)
            .Move(CKey3, FColor.Left + FColor.Width + .FORMMARGIN_H, FColor.Top, -1, -1)
            .Move(FontExOpt, Label9.Left, FSList.Top + FSList.Height + .FORMMARGIN_H, -1, -1)
            ' The font frame's height follows its last row, FontExOpt, plus one FORMMARGIN.
            Frame5.Height = FontExOpt.Top + FontExOpt.Height + .FORMMARGIN


            GB1.Text = "テキスト"
            Label10.Text = "属性(&L)"
            Label11.Text = "書式(&J)"
            MlutiOpt.Text = "複数行を表示する(&S)"
            WordOpt.Text = "単語区切りを有効にする(&W)"
            Frame4.Text = "配置(&P)"
            Label12.Text = "横方向:"
            Label13.Text = "縦方向:"
            Label15.Text = "テキスト(&X)"
            ' GB1, the text group, is placed below the font frame with the same left edge and
            ' width.
            .Move(GB1, Frame5.Left, Frame5.Top + Frame5.Height + .FORMMARGIN_H, Frame5.Width, -1)

            .Move(Label12, .FORMMARGIN, CInt(.FORMMARGIN_W + (AlignList.Height - Label12.Height) / 2), -1, -1)
            ' The alignment lists start after whichever of Label12 and Label13 is wider, so both
            ' labels fit in the column in front of them.
            If Label12.Width > Label13.Width Then
                .Move(AlignList, Label12.Left + Label12.Width + .FORMMARGIN_H, .FORMMARGIN_W, 100, -1)
            Else
                .Move(AlignList, Label12.Left + Label13.Width + .FORMMARGIN_H, .FORMMARGIN_W, 100, -1)
            End If
            .Move(Label13, Label12.Left, CInt(AlignList.Top + AlignList.Height + (VAlignList.Height - Label13.Height) / 2 + .FORMMARGIN_H), -1, -1)
            .Move(VAlignList, AlignList.Left, AlignList.Top + AlignList.Height + .FORMMARGIN_H, 100, -1)
            ' Frame4's width is known only once AlignList is placed. The frame is then pinned to
            ' GB1's right edge and made tall enough to reach past VAlignList.
            Frame4.Width = AlignList.Left + AlignList.Width + .FORMMARGIN
            .Move(Frame4, GB1.ClientRectangle.Width - (Frame4.Width + .FORMMARGIN), .FORMMARGIN_W, -1, VAlignList.Top + VAlignList.Height + .FORMMARGIN)

            ' TextMode and Boxformat start after the wider of Label10 and Label11 and reach
            ' towards Frame4's left side, so the text settings fill the space the alignment frame
            ' leaves.
            If Label10.Width > Label11.Width Then
                .Move(TextMode, .FORMMARGIN + Label10.Width + .FORMMARGIN_H, .FORMMARGIN_W, Frame4.Left - (.FORMMARGIN + Label10.Width + .FORMMARGIN), -1)
            Else
                .Move(TextMode, .FORMMARGIN + Label11.Width + .FORMMARGIN_H, .FORMMARGIN_W, Frame4.Left - (.FORMMARGIN + Label11.Width + .FORMMARGIN), -1)
            End If
            .Move(Label10, .FORMMARGIN, CInt(.FORMMARGIN_W + (TextMode.Height - Label10.Height) / 2), -1, -1)
            .Move(Boxformat, TextMode.Left, TextMode.Top + TextMode.Height + .FORMMARGIN_H, TextMode.Width, -1)
            .Move(Label11, Label10.Left, CInt((Boxformat.Height - Label11.Height) / 2 + Boxformat.Top), -1, -1)
            .Move(MlutiOpt, Label11.Left, Boxformat.Top + Boxformat.Height + .FORMMARGIN_H, -1, -1)
            .Move(WordOpt, MlutiOpt.Left, MlutiOpt.Top + MlutiOpt.Height + .FORMMARGIN_H, -1, -1)
            ' Label14 is a strip 2 units high across the group that separates the options above
            ' from the text field below; Label15 and BoxText take their left edge and width from
            ' it.
            .Move(Label14, .FORMMARGIN, WordOpt.Top + WordOpt.Height + .FORMMARGIN_H, GB1.ClientRectangle.Width - .FORMMARGIN_W, 2)
            .Move(Label15, Label14.Left, Label14.Top + Label14.Height + .FORMMARGIN_H, -1, -1)
            ' BoxText is as wide as the strip and three Boxformat heights tall, which leaves room
            ' for several lines.
            .Move(BoxText, Label15.Left, Label15.Top + Label15.Height + .FORMMARGIN_H, Label14.Width, Boxformat.Height * 3)
            GB1.Height = BoxText.Top + BoxText.Height + .FORMMARGIN

            OkKey.Text = "ＯＫ"
            CancelKey.Text = "キャンセル"
            ASetKey.Text = "適用(&B)"
            HelpKey.Text = "ヘルプ(&H)"
            ' All four buttons take the common button size from pclsCONTROL before their positions
            ' are worked out from those widths.
            HelpKey.Width = .BUTTONWIDTH
            HelpKey.Height = .BUTTONHEIGHT
            OkKey.Width = .BUTTONWIDTH
            OkKey.Height = .BUTTONHEIGHT
            CancelKey.Width = .BUTTONWIDTH
            CancelKey.Height = .BUTTONHEIGHT
            ASetKey.Width = .BUTTONWIDTH
            ASetKey.Height = .BUTTONHEIGHT
            ' The buttons form one right-aligned row under GB1. Help's right edge meets GB1's
            ' right edge, and Apply, Cancel and OK are placed leftwards with 6-unit gaps, each
            ' left edge computed from the button placed before it.
            .Move(HelpKey, GB1.Left + GB1.Width - HelpKey.Width, GB1.Top + GB1.Height + .FORMMARGIN_H, -1, -1)
            ASetKey.Left = CInt(HelpKey.Left - (ASetKey.Width + 6))
            ASetKey.Top = HelpKey.Top
            CancelKey.Left = CInt(ASetKey.Left - (CancelKey.Width + 6))
            CancelKey.Top = ASetKey.Top
            OkKey.Left = CInt(CancelKey.Left - (OkKey.Width + 6))
            OkKey.Top = CancelKey.Top
        End With
        ' The window size is the content extent plus 12 units of padding plus the non-client
        ' border, taken as outer size minus client size. For a window 300 wide with a 284-wide
        ' client area and GB1 ending at 500, the width becomes 500 + 12 + 16 = 528.
        Me.Width = GB1.Left + GB1.Width + 12 + (Me.Width - Me.ClientRectangle.Width)
        Me.Height = OkKey.Top + OkKey.Height + 12 + (Me.Height - Me.ClientRectangle.Height)

        ' The wait cursor stays on while the lists are filled and the record is loaded. Because
        ' errors resume at the next statement, the reset to the default cursor near the end is
        ' still reached after a logged failure.
        Me.Cursor = Cursors.WaitCursor

        'タイトルにBOxさんのプロパティと入れる
        Me.Text = "BOX" & pobjHPT.ActiveBoxIndex & "のプロパティ"

        'スタイルメニューの更新
        With FSList
            ' The order of these ten styles is fixed. Indices 0 to 9 are the codes that the nested
            ' Ifs below and the Select Case blocks in Apply and OK translate to and from the bold,
            ' italic, underline, whiteout and superbold flags.
            .Items.Clear()
            .Items.Add("普通")
            .Items.Add("ボールド")
            .Items.Add("下線付き")
            .Items.Add("下線付きボールド")
            .Items.Add("イタリック")
            .Items.Add("イタリックボールド")
            .Items.Add("下線付きイタリック")
            .Items.Add("下線付きイタリックボールド")
            .Items.Add("白抜き")
            .Items.Add("極太")
        End With

        With TextMode
            ' Index 0 is literal text. Indices 1 to 6 correspond, in order, to the keywords
            ' filename, basename, directory, pagenum, date and timestamp used by the Select Case
            ' below and by Apply and OK.
            .Items.Clear()
            .Items.Add("通常のテキスト")
            .Items.Add("ファイル名（フルパス）")
            .Items.Add("ファイル名")
            .Items.Add("ディレクトリ名")
            .Items.Add("ページ番号")
            .Items.Add("時間")
            .Items.Add("タイムスタンプ")
        End With
        With AlignList
            ' The position in these two lists is stored directly as Align and Valign, so the item
            ' order must stay in step with the stored values.
            .Items.Clear()
            .Items.Add("左揃え")
            .Items.Add("中央揃え")
            .Items.Add("右揃え")
        End With
        With VAlignList
            .Items.Clear()
            .Items.Add("上揃え")
            .Items.Add("中央揃え")
            .Items.Add("下揃え")
        End With

        ' The position limits come from the current device page. X runs from the left minimum
        ' margin up to the paper width less both side margins; for a 210 mm page with 5 mm on each
        ' side that is 5 to 200. Y uses the paper height and the top and bottom margins the same
        ' way.
        SizeOpt0.Minimum = HPTForm.DeviceSection.MinMarginLeftMM
        SizeOpt0.Maximum = HPTForm.DeviceSection.PaperWidthMM - (HPTForm.DeviceSection.MinMarginLeftMM + HPTForm.DeviceSection.MinMarginRightMM)
        SizeOpt1.Minimum = HPTForm.DeviceSection.MinMarginTopMM
        SizeOpt1.Maximum = HPTForm.DeviceSection.PaperHeightMM - (HPTForm.DeviceSection.MinMarginTopMM + HPTForm.DeviceSection.MinMarginBottomMM)

        ' Width and height have a floor of 5 and the same ceiling as the position on their axis.
        SizeOpt2.Minimum = 5
        SizeOpt2.Maximum = HPTForm.DeviceSection.PaperWidthMM - (HPTForm.DeviceSection.MinMarginLeftMM + HPTForm.DeviceSection.MinMarginRightMM)
        SizeOpt3.Minimum = 5
        SizeOpt3.Maximum = HPTForm.DeviceSection.PaperHeightMM - (HPTForm.DeviceSection.MinMarginTopMM + HPTForm.DeviceSection.MinMarginBottomMM)

        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK2)")
        ' no is the index of the box being edited; Apply and OK read pobjHPT.ActiveBoxIndex again
        ' when they write back.
        Dim no As Integer = pobjHPT.ActiveBoxIndex
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK2)X=" & HPTForm.BoxSection(no).X)
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK2)Y=" & HPTForm.BoxSection(no).Y)
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK2)CX=" & HPTForm.BoxSection(no).Cx)
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK2)CY=" & HPTForm.BoxSection(no).Cy)

        ' Each stored value is clamped into its spinner's range before being assigned, because a
        ' NumericUpDown throws when Value lies outside Minimum and Maximum. The clamp writes into
        ' the BoxSection record itself, so an X of 2 against a minimum of 5 becomes 5 in the
        ' record even if the dialog is then cancelled.
        If SizeOpt0.Minimum > HPTForm.BoxSection(no).X Then HPTForm.BoxSection(no).X = SizeOpt0.Minimum
        If SizeOpt0.Maximum < HPTForm.BoxSection(no).X Then HPTForm.BoxSection(no).X = SizeOpt0.Maximum
        SizeOpt0.Value = HPTForm.BoxSection(no).X
        If SizeOpt1.Minimum > HPTForm.BoxSection(no).Y Then HPTForm.BoxSection(no).Y = SizeOpt1.Minimum
        If SizeOpt1.Maximum < HPTForm.BoxSection(no).Y Then HPTForm.BoxSection(no).Y = SizeOpt1.Maximum
        SizeOpt1.Value = HPTForm.BoxSection(no).Y
        If SizeOpt2.Minimum > HPTForm.BoxSection(no).Cx Then HPTForm.BoxSection(no).Cx = SizeOpt2.Minimum
        If SizeOpt2.Maximum < HPTForm.BoxSection(no).Cx Then HPTForm.BoxSection(no).Cx = SizeOpt2.Maximum
        SizeOpt2.Value = HPTForm.BoxSection(no).Cx
        If SizeOpt3.Minimum > HPTForm.BoxSection(no).Cy Then HPTForm.BoxSection(no).Cy = SizeOpt3.Minimum
        If SizeOpt3.Maximum < HPTForm.BoxSection(no).Cy Then HPTForm.BoxSection(no).Cy = SizeOpt3.Maximum
        SizeOpt3.Value = HPTForm.BoxSection(no).Cy
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK3)X=" & HPTForm.BoxSection(no).X)
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK3)Y=" & HPTForm.BoxSection(no).Y)
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK3)CX=" & HPTForm.BoxSection(no).Cx)
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK3)CY=" & HPTForm.BoxSection(no).Cy)

        ' BGMode True is shown as a checked transparency box. The colour label, text box and
        ' picker are enabled only when it is False, the same rule TransOpt_CheckedChanged applies
        ' later.
        If (HPTForm.BoxSection(no).BGMode = True) Then
            TransOpt.CheckState = CheckState.Checked
            Label5.Enabled = False
            BGColor.Enabled = False
            CKey1.Enabled = False
        Else
            TransOpt.CheckState = CheckState.Unchecked
            Label5.Enabled = True
            BGColor.Enabled = True
            CKey1.Enabled = True
        End If
        BGColor.Text = HPTForm.BoxSection(no).BGColor

        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK4)")
        ' A FrameLine of 0 means no frame: the check box is cleared, the spinner shows 0 and the
        ' frame controls are disabled. Any other value checks the box and is loaded into
        ' FrameSize, so it has to lie within that spinner's range.
        If (HPTForm.BoxSection(no).FrameLine = 0) Then
            FrameOpt.CheckState = CheckState.Unchecked
            FrameSize.Value = 0
            Label6.Enabled = False
            FrameSize.Enabled = False
            Label7.Enabled = False
            FrameColor.Enabled = False
            CKey2.Enabled = False
        Else
            FrameOpt.CheckState = CheckState.Checked
            FrameSize.Value = HPTForm.BoxSection(no).FrameLine
            Label6.Enabled = True
            FrameSize.Enabled = True
            Label7.Enabled = True
            FrameColor.Enabled = True
            CKey2.Enabled = True
        End If

        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK5)")
        FrameColor.Text = HPTForm.BoxSection(no).FrameColor

        ' The stored values are used as list positions unchanged. A value other than -1 to 2 fails
        ' and is logged by the error handler, and the next statement still runs.
        AlignList.SelectedIndex = HPTForm.BoxSection(no).Align
        VAlignList.SelectedIndex = HPTForm.BoxSection(no).Valign

        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK6)")
        Dim Find As Integer = 0
        ' The font list is rebuilt each time from the font families installed on this machine.
        FList.Items.Clear()
        For Each Item As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
            FList.Items.Add(Item.Name)
        Next

        ' Looks for the stored FontName with an exact, case-sensitive string comparison and stops
        ' at the first hit. If no family matches, the list keeps the no-selection state left by
        ' Items.Clear.
        For Find = 0 To FList.Items.Count - 1
            If FList.Items(Find).ToString = HPTForm.BoxSection(no).FontName Then
                FList.SelectedIndex = Find
                Exit For
            End If
        Next
        ' FSize must accept the stored size within its range. FontCharSet is shown as text and
        ' turned back into a number by Apply and OK.
        FSize.Value = HPTForm.BoxSection(no).FontSize
        FontCharSetOpt.Text = HPTForm.BoxSection(no).FontCharSet

        If HPTForm.BoxSection(no).FontEx Then
            FontExOpt.CheckState = CheckState.Checked
        Else
            FontExOpt.CheckState = CheckState.Unchecked
        End If

        ' Converts the five style flags to one FSList index. Bold, italic and underline are
        ' combined first; whiteout and superbold are checked only when all three are off, and
        ' whiteout wins over superbold. Bold False with Underline and Italic True gives 6, and
        ' Whiteout with Superbold and nothing else gives 8.
        If HPTForm.BoxSection(no).FontBold Then
            If HPTForm.BoxSection(no).FontItalic Then
                If HPTForm.BoxSection(no).FontUnderline Then
                    FSList.SelectedIndex = 7
                Else
                    FSList.SelectedIndex = 5
                End If
            Else
                If HPTForm.BoxSection(no).FontUnderline Then
                    FSList.SelectedIndex = 3
                Else
                    FSList.SelectedIndex = 1
                End If
            End If
        Else
            If HPTForm.BoxSection(no).FontUnderline Then
                If HPTForm.BoxSection(no).FontItalic Then
                    FSList.SelectedIndex = 6
                Else
                    FSList.SelectedIndex = 2
                End If
            Else
                If HPTForm.BoxSection(no).FontItalic Then
                    FSList.SelectedIndex = 4
                Else
                    If HPTForm.BoxSection(no).FontWhiteout Then
                        FSList.SelectedIndex = 8
                    Else
                        If HPTForm.BoxSection(no).FontSuperbold Then
                            FSList.SelectedIndex = 9
                        Else
                            FSList.SelectedIndex = 0
                        End If
                    End If
                End If
            End If
        End If
        ' Keywords are matched through LCase, so PageNum or PAGENUM also selects the page-number
        ' mode. Setting SelectedIndex raises TextMode_SelectedIndexChanged, which loads Boxformat
        ' and, for mode 0, fills BoxText; the BoxText assignment in each case runs after that
        ' handler.
        Select Case LCase(HPTForm.BoxSection(no).Text)
            Case "filename"
                TextMode.SelectedIndex = 1
                BoxText.Text = ""
            Case "basename"
                TextMode.SelectedIndex = 2
                BoxText.Text = ""
            Case "directory"
                TextMode.SelectedIndex = 3
                BoxText.Text = ""
            Case "pagenum"
                TextMode.SelectedIndex = 4
                BoxText.Text = ""
            Case "date"
                TextMode.SelectedIndex = 5
                BoxText.Text = ""
            Case "timestamp"
                TextMode.SelectedIndex = 6
                BoxText.Text = ""
            Case Else
                TextMode.SelectedIndex = 0
                ' For literal text the stored string goes through pobjHPT.ChangeCrLf. Because this
                ' runs after the mode handler, its result is what stays in the box.
                BoxText.Text = pobjHPT.ChangeCrLf(HPTForm.BoxSection(no).Text)
        End Select
        If HPTForm.BoxSection(no).Multiline Then
            MlutiOpt.CheckState = CheckState.Checked
        Else
            MlutiOpt.CheckState = CheckState.Unchecked
        End If
        If HPTForm.BoxSection(no).Wordbreak = True Then
            WordOpt.CheckState = CheckState.Checked
        Else
            WordOpt.CheckState = CheckState.Unchecked
        End If

        FColor.Text = HPTForm.BoxSection(no).TextColor

        ' しばらくapply キーは押せないよう
        ASetKey.Enabled = False
        'イベントハンドラの設定
        pobjMF.InfoErrorLog("BoxProWin:Load(CHECK7)")
        ' The assignments above raise the change handlers wired with Handles, and each of them
        ' enables Apply, which is why Apply is turned off only after them. The spinner, key and
        ' picker handlers are attached here, after the spinners received their values, so loading
        ' is not counted as an edit.
        AddHandler CKey1.Click, AddressOf CKey_Click
        AddHandler CKey2.Click, AddressOf CKey_Click
        AddHandler CKey3.Click, AddressOf CKey_Click
        AddHandler SizeOpt0.ValueChanged, AddressOf SizeOpt_ValueChanged
        AddHandler SizeOpt1.ValueChanged, AddressOf SizeOpt_ValueChanged
        AddHandler SizeOpt2.ValueChanged, AddressOf SizeOpt_ValueChanged
        AddHandler SizeOpt3.ValueChanged, AddressOf SizeOpt_ValueChanged
        AddHandler SizeOpt0.KeyPress, AddressOf SizeOpt_KeyPress
        AddHandler SizeOpt1.KeyPress, AddressOf SizeOpt_KeyPress
        AddHandler SizeOpt2.KeyPress, AddressOf SizeOpt_KeyPress
        AddHandler SizeOpt3.KeyPress, AddressOf SizeOpt_KeyPress
        AddHandler SizeOpt0.KeyUp, AddressOf SizeOpt_KeyUp
        AddHandler SizeOpt1.KeyUp, AddressOf SizeOpt_KeyUp
        AddHandler SizeOpt2.KeyUp, AddressOf SizeOpt_KeyUp
        AddHandler SizeOpt3.KeyUp, AddressOf SizeOpt_KeyUp

        Dim HelpString As String
        ' The strings registered with HLPCtl are the ones RequestPopupHelp reads back through
        ' GetHelpString; several controls share one text.
        With HLPCtl
            HelpString = "BOXの配置を設定します。"
            .SetHelpString(SizeOpt0, HelpString)
            .SetHelpString(SizeOpt1, HelpString)
            .SetHelpString(SizeOpt2, HelpString)
            .SetHelpString(SizeOpt3, HelpString)
            .SetHelpString(TransOpt, "背景を透明にするかどうかを設定します。" & vbCrLf & _
                                     "チェックをつけると透明になり、チェックをはずすと不透明になります。")
            .SetHelpString(BGColor, "背景色を指定します。" & vbCrLf & _
                                   "色の指定方法は、16進数で、RGB値で指定します。HTMLタグでの色指定と同じです。")
            .SetHelpString(CKey1, "カラーを選択するダイアログが表示されます。")
            .SetHelpString(CKey2, "カラーを選択するダイアログが表示されます。")
            .SetHelpString(CKey3, "カラーを選択するダイアログが表示されます。")
            .SetHelpString(FrameOpt, "BOXを枠で囲むかどうかを設定します。")
            .SetHelpString(FrameSize, "枠線の太さをmmで指定します。" & vbCrLf & _
                                    "0を指定すると枠線無しとなります。")
            .SetHelpString(FrameColor, "枠線の色を指定します。" & vbCrLf & _
                                      "色の指定方法は、16進数で、RGB値で指定します。HTMLタグでの色指定と同じです。")
            .SetHelpString(FList, "テキストのフォント名を指定します。")
            .SetHelpString(FSize, "テキストのフォントサイズをポイントで指定します。")
            .SetHelpString(FColor, "テキストの色を指定します。" & vbCrLf & _
                                   "色の指定方法は、16進数で、RGB値で指定します。HTMLタグでの色指定と同じです。")
            .SetHelpString(FSList, "テキストのフォントスタイルを指定します。")
            .SetHelpString(TextMode, "表示する情報の属性を設定します。")
            .SetHelpString(MlutiOpt, "\nを改行とみなすかどうかの設定です。" & vbCrLf & _
                                     "チェックされていれば改行としチェックされていなければ改行としなくなります。")
            .SetHelpString(WordOpt, "MultiLine のオプションにチェックが入っているとき、さらに単語の区切りで折り返すかどうかを設定します。" & vbCrLf & _
                                    "チェックしなかった場合は、折り返さなくて、チェックした場合は折り返します。")
            .SetHelpString(AlignList, "テキストの横方向の配置を設定します。")
            .SetHelpString(VAlignList, "テキストの縦方向の配置を設定します。")
            .SetHelpString(BoxText, "Text で特殊文字のpagenum,date,timestamp を指定した場合に挿入する文字列のフォーマットを指定します。")
            .SetHelpString(Boxformat, "Text で特殊文字のpagenum,date,timestamp を指定した場合に挿入する文字列のフォーマットを指定します。")
            HelpString = ""
            HelpString = "フォントの文字セットを設定します。" & vbCrLf & "設定値につきましては、ヘルプの「印刷テンプレートファイルについて」で確認してください。"
            .SetHelpString(FontCharSetOpt, HelpString)

            .SetHelpString(FontExOpt, "このオプションをチェックするとフォントの描画を本文部分と同じ方法で描画します。")
        End With

        ' Help requests from the frames and labels are routed to the same popup handler as the
        ' editing controls, although this method registers no string for the frames and labels.
        AddHandler Frame1.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label1.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label2.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label3.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label4.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label5.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label6.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label7.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label8.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label9.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label10.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label11.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label12.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label13.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label14.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Label15.HelpRequested, AddressOf RequestPopupHelp
        AddHandler SizeOpt0.HelpRequested, AddressOf RequestPopupHelp
        AddHandler SizeOpt1.HelpRequested, AddressOf RequestPopupHelp
        AddHandler SizeOpt2.HelpRequested, AddressOf RequestPopupHelp
        AddHandler SizeOpt3.HelpRequested, AddressOf RequestPopupHelp
        AddHandler TransOpt.HelpRequested, AddressOf RequestPopupHelp
        AddHandler BGColor.HelpRequested, AddressOf RequestPopupHelp
        AddHandler CKey1.HelpRequested, AddressOf RequestPopupHelp
        AddHandler CKey2.HelpRequested, AddressOf RequestPopupHelp
        AddHandler CKey3.HelpRequested, AddressOf RequestPopupHelp
        AddHandler FrameOpt.HelpRequested, AddressOf RequestPopupHelp
        AddHandler FrameSize.HelpRequested, AddressOf RequestPopupHelp
        AddHandler FrameColor.HelpRequested, AddressOf RequestPopupHelp
        AddHandler FList.HelpRequested, AddressOf RequestPopupHelp
        AddHandler FSize.HelpRequested, AddressOf RequestPopupHelp
        AddHandler FColor.HelpRequested, AddressOf RequestPopupHelp
        AddHandler FSList.HelpRequested, AddressOf RequestPopupHelp
        AddHandler TextMode.HelpRequested, AddressOf RequestPopupHelp
        AddHandler Boxformat.HelpRequested, AddressOf RequestPopupHelp
        AddHandler MlutiOpt.HelpRequested, AddressOf RequestPopupHelp
        AddHandler WordOpt.HelpRequested, AddressOf RequestPopupHelp
        AddHandler AlignList.HelpRequested, AddressOf RequestPopupHelp
        AddHandler VAlignList.HelpRequested, AddressOf RequestPopupHelp
        AddHandler BoxText.HelpRequested, AddressOf RequestPopupHelp

        Me.Cursor = Cursors.Default
        Exit Sub
' Logs the error number and description, clears Err, and resumes at the statement after the one
' that failed.
ERROR_:
        pobjMF.InfoErrorLog("BoxProWin:Load(ERROR)NO=" & Err.Number & ":" & Err.Description)
        Err.Clear()
        Resume Next
    End Sub


    ''' <summary>
    ''' An edit marks the dialog as changed by enabling Apply. OkKey_Click later reads that same
    ''' Enabled state to decide whether the preview needs refreshing.
    ''' </summary>
    Private Sub SizeOpt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Only character codes 48 to 57, the digits, pass through. Setting Handled swallows every
    ''' other character, including the minus sign, the decimal point and Backspace (code 8), so only
    ''' whole non-negative numbers can be typed into the position and size spinners.
    ''' </summary>
    Private Sub SizeOpt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case Asc(e.KeyChar)
            Case 48 To 57 '0 - 9 
            Case Else
                e.Handled = True
        End Select
    End Sub
    Private Sub SizeOpt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Return
    End Sub

    ''' <summary>
    ''' Opens the colour dialog for the picker button that was clicked, identified by its Name
    ''' compared in lower case. The dialog starts on the colour parsed from the matching text box,
    ''' which is also its only custom colour. Any result other than Cancel writes the choice back as
    ''' an HTML colour string, which raises that box's TextChanged handler and so enables Apply.
    ''' </summary>
    Private Sub CKey_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is System.Windows.Forms.Button Then
            Dim wbutton As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
            Dim wTextBox As System.Windows.Forms.TextBox = Nothing '仮決め
            Select Case LCase(wbutton.Name)
                Case "ckey1"
                    wTextBox = Me.BGColor
                Case "ckey2"
                    wTextBox = Me.FrameColor
                Case "ckey3"
                    wTextBox = Me.FColor
            End Select
            ' A button whose name matches none of the three leaves wTextBox as Nothing, and the
            ' dialog is not shown.
            If wTextBox Is Nothing Then
                Return
            End If
            Dim colString As String = wTextBox.Text
            Dim colObj As System.Drawing.Color = pobjMF.HTMLColorToColorObject(colString)
            With Me.ColorDialog
                .AnyColor = True
                .AllowFullOpen = True
                ' A one-element array, so the custom-colour palette offers just the colour
                ' currently in the text box.
                Dim wCustomColors(0) As System.Int32
                wCustomColors(0) = pobjMF.HTMLColorToInt32(colString)
                .CustomColors = wCustomColors
                .Color = pobjMF.HTMLColorToColorObject(colString)
                If System.Windows.Forms.DialogResult.Cancel <> .ShowDialog() Then
                    wTextBox.Text = pobjMF.ColorObjectToHTMLColor(.Color)
                    Return
                End If
            End With
        End If
        Return
    End Sub

    ''' <summary>
    ''' Shows the sender's registered help string as a popup. Setting Handled stops the request from
    ''' passing up to the parent control; when the string is empty the event is left unhandled.
    ''' </summary>
    Private Sub RequestPopupHelp(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        Dim HelpString As String = Me.HLPCtl.GetHelpString(sender)
        If HelpString <> "" Then
            pobjMF.ShowPopupHelp(sender, HelpString)
            hlpevent.Handled = True
        End If
        Return
    End Sub

    ''' <summary>
    ''' Changing the horizontal alignment counts as an edit; VAlignList has its own handler further
    ''' down.
    ''' </summary>
    Private Sub AlignList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlignList.SelectedIndexChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the controls back into the active box record, refreshes the preview, then disables
    ''' Apply so the dialog counts as unchanged again. OkKey_Click repeats this mapping, so a change
    ''' here has to be made there as well.
    ''' </summary>
    Private Sub ASetKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ASetKey.Click
        Dim no As Integer
        no = pobjHPT.ActiveBoxIndex

        HPTForm.BoxSection(no).X = SizeOpt0.Value
        HPTForm.BoxSection(no).Y = SizeOpt1.Value
        HPTForm.BoxSection(no).Cx = SizeOpt2.Value
        HPTForm.BoxSection(no).Cy = SizeOpt3.Value

        If (TransOpt.CheckState = CheckState.Unchecked) Then
            HPTForm.BoxSection(no).BGMode = False
        Else
            HPTForm.BoxSection(no).BGMode = True
        End If
        HPTForm.BoxSection(no).BGColor = BGColor.Text
        ' With the frame option unchecked, FrameLine 0 and an empty FrameColor are stored whatever
        ' the spinner and colour box still show, which Load reads back as no frame.
        If FrameOpt.CheckState = CheckState.Unchecked Then
            HPTForm.BoxSection(no).FrameLine = 0
            HPTForm.BoxSection(no).FrameColor = ""
        Else
            HPTForm.BoxSection(no).FrameLine = FrameSize.Value
            HPTForm.BoxSection(no).FrameColor = FrameColor.Text
        End If
        ' FontName is taken from the combo box text, not from the selected item.
        HPTForm.BoxSection(no).FontName = FList.Text
        HPTForm.BoxSection(no).FontSize = FSize.Value
        ' Read through Val as the template loader does, so empty or non-numeric text gives 0. Text
        ' with a fraction such as "1.5" is rounded.
        HPTForm.BoxSection(no).FontCharSet = CInt(Val(FontCharSetOpt.Text))
        If FontExOpt.CheckState = CheckState.Checked Then
            HPTForm.BoxSection(no).FontEx = True
        Else
            HPTForm.BoxSection(no).FontEx = False
        End If
        ' The reverse of the mapping in Load. Each index sets all five flags, so whiteout and
        ' superbold are never both True and never combined with bold, italic or underline. Index
        ' -1, no selection, falls into Case Else and clears all five.
        Select Case FSList.SelectedIndex
            Case 0
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 1
                HPTForm.BoxSection(no).FontBold = True
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 2
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = True
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 3
                HPTForm.BoxSection(no).FontBold = True
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = True
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 4
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = True
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 5
                HPTForm.BoxSection(no).FontBold = True
                HPTForm.BoxSection(no).FontItalic = True
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 6
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = True
                HPTForm.BoxSection(no).FontUnderline = True
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 7
                HPTForm.BoxSection(no).FontBold = True
                HPTForm.BoxSection(no).FontItalic = True
                HPTForm.BoxSection(no).FontUnderline = True
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 8
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = True
            Case 9
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = True
                HPTForm.BoxSection(no).FontWhiteout = False
            Case Else
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
        End Select
        HPTForm.BoxSection(no).Align = AlignList.SelectedIndex
        HPTForm.BoxSection(no).Valign = VAlignList.SelectedIndex
        If (MlutiOpt.CheckState = CheckState.Unchecked) Then
            HPTForm.BoxSection(no).Multiline = False
        Else
            HPTForm.BoxSection(no).Multiline = True
        End If
        If WordOpt.CheckState = CheckState.Unchecked Then
            HPTForm.BoxSection(no).Wordbreak = False
        Else
            HPTForm.BoxSection(no).Wordbreak = True
        End If
        With TextMode
            ' Only the page-number, date and timestamp modes write Format; the other modes leave
            ' the stored Format as it was. With no mode selected, index -1, no case matches and
            ' Text is left unchanged.
            Select Case TextMode.SelectedIndex
                Case 0
                    HPTForm.BoxSection(no).Text = Me.BoxText.Text
                Case 1
                    HPTForm.BoxSection(no).Text = "filename"
                Case 2
                    HPTForm.BoxSection(no).Text = "basename"
                Case 3
                    HPTForm.BoxSection(no).Text = "directory"
                Case 4
                    HPTForm.BoxSection(no).Text = "pagenum"
                    HPTForm.BoxSection(no).Format = Boxformat.Text
                Case 5
                    HPTForm.BoxSection(no).Text = "date"
                    HPTForm.BoxSection(no).Format = Boxformat.Text
                Case 6
                    HPTForm.BoxSection(no).Text = "timestamp"
                    HPTForm.BoxSection(no).Format = Boxformat.Text
            End Select
        End With
        HPTForm.BoxSection(no).TextColor = FColor.Text

        ' The preview is refreshed from the record just written, and Apply is disabled only
        ' afterwards. The writes above change no control, so no handler turns Apply back on.
        pobjHPT.RefreshPreview()
        ASetKey.Enabled = False
    End Sub

    ''' <summary>
    ''' Typing a colour and choosing one through CKey_Click both arrive here, since the picker
    ''' writes into this text box.
    ''' </summary>
    Private Sub BGColor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BGColor.TextChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Edits to the format pattern count as changes, including those made by
    ''' TextMode_SelectedIndexChanged when it loads a stored or default pattern.
    ''' </summary>
    Private Sub Boxformat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Boxformat.TextChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Load sets AcceptButton to OkKey. Clearing it here and restoring it in BoxText_LostFocus
    ''' means Enter confirms the dialog everywhere except inside the text field.
    ''' </summary>
    Private Sub BoxText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoxText.GotFocus
        Me.AcceptButton = Nothing '取りあえずMultiLine にしてありここでは、エンターキーは改行にする(RightWrite で MultiLine)
    End Sub

    Private Sub BoxText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoxText.LostFocus
        Me.AcceptButton = OkKey 'エンターキーはＯＫボタンとする
    End Sub
    ''' <summary>
    ''' Also raised when TextMode_SelectedIndexChanged reloads the text for mode 0.
    ''' </summary>
    Private Sub BoxText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoxText.TextChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Closes without writing the controls back. Changes already applied with Apply, and the range
    ''' clamping done in Load, stay in the record.
    ''' </summary>
    Private Sub CancelKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelKey.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Keeps the background colour controls in step with the transparency option, matching the
    ''' initial state set by Load. The text box takes FColor's back colour when enabled and
    ''' TransOpt's when disabled, so it looks either like an editable field or like the surrounding
    ''' panel.
    ''' </summary>
    Private Sub TransOpt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TransOpt.CheckedChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
        If Me.TransOpt.CheckState = CheckState.Unchecked Then
            Me.Label5.Enabled = True
            Me.BGColor.Enabled = True
            Me.CKey1.Enabled = True
            Me.BGColor.BackColor = Me.FColor.BackColor
        Else
            Me.Label5.Enabled = False
            Me.BGColor.Enabled = False
            Me.CKey1.Enabled = False
            Me.BGColor.BackColor = Me.TransOpt.BackColor
        End If
    End Sub

    Private Sub FColor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FColor.TextChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    Private Sub FList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FList.SelectedIndexChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    Private Sub FrameColor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameColor.TextChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the frame option, with FList's back colour as the editable look. Turning
    ''' the frame off does not reset FrameSize or FrameColor; Apply and OK store 0 and an empty
    ''' colour instead.
    ''' </summary>
    Private Sub FrameOpt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrameOpt.CheckStateChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
        If FrameOpt.CheckState = CheckState.Unchecked Then
            Label6.Enabled = False
            FrameSize.Enabled = False
            Label7.Enabled = False
            FrameColor.Enabled = False
            CKey2.Enabled = False
            Me.FrameSize.BackColor = Me.FrameOpt.BackColor
            Me.FrameColor.BackColor = Me.FrameOpt.BackColor
        Else
            Label6.Enabled = True
            FrameSize.Enabled = True
            Label7.Enabled = True
            FrameColor.Enabled = True
            CKey2.Enabled = True
            Me.FrameSize.BackColor = Me.FList.BackColor
            Me.FrameColor.BackColor = Me.FList.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Frame width accepts the digits and the decimal point (code 46), so fractional widths can be
    ''' typed; every other character, Backspace included, is swallowed.
    ''' </summary>
    Private Sub FrameSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FrameSize.KeyPress
        Select Case Asc(e.KeyChar)
            Case 48 To 57 '0 - 9 
            Case 46 '小数点
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Sub FrameSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameSize.ValueChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Font size uses the same filter as the frame width: digits and the decimal point only.
    ''' </summary>
    Private Sub FSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FSize.KeyPress
        Select Case Asc(e.KeyChar)
            Case 48 To 57 '0 - 9 
            Case 46 '小数点
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Size changes from typing or the spinner arrows count as edits.
    ''' </summary>
    Private Sub FSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FSize.ValueChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Picking another style counts as an edit; the index is mapped to the five flags only when
    ''' Apply or OK runs.
    ''' </summary>
    Private Sub FSList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FSList.SelectedIndexChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    Private Sub HelpKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpKey.Click
        System.Windows.Forms.Help.ShowHelp(sender, pstrHTMLHelpPath, System.Windows.Forms.HelpNavigator.Topic, "/html/" & "HELPC_BOXPRO" & ".html")
    End Sub

    ''' <summary>
    ''' Toggling multi-line display counts as an edit; the flag is stored as Multiline by Apply and
    ''' OK.
    ''' </summary>
    Private Sub MlutiOpt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MlutiOpt.CheckStateChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Commits the dialog like Apply, then closes it. The Apply state is read first because it
    ''' tells whether anything changed since the last Apply, and the preview is refreshed only in
    ''' that case.
    ''' </summary>
    Private Sub OkKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkKey.Click
        Dim ExecApply As Boolean = False
        If ASetKey.Enabled = True Then
            ExecApply = True
        End If
        Dim no As Integer
        no = pobjHPT.ActiveBoxIndex

        HPTForm.BoxSection(no).X = SizeOpt0.Value
        HPTForm.BoxSection(no).Y = SizeOpt1.Value
        HPTForm.BoxSection(no).Cx = SizeOpt2.Value
        HPTForm.BoxSection(no).Cy = SizeOpt3.Value

        If (TransOpt.CheckState = CheckState.Unchecked) Then
            HPTForm.BoxSection(no).BGMode = False
        Else
            HPTForm.BoxSection(no).BGMode = True
        End If
        HPTForm.BoxSection(no).BGColor = BGColor.Text
        If FrameOpt.CheckState = CheckState.Unchecked Then
            HPTForm.BoxSection(no).FrameLine = 0
            HPTForm.BoxSection(no).FrameColor = ""
        Else
            HPTForm.BoxSection(no).FrameLine = FrameSize.Value
            HPTForm.BoxSection(no).FrameColor = FrameColor.Text
        End If
        HPTForm.BoxSection(no).FontName = FList.Text
        HPTForm.BoxSection(no).FontSize = FSize.Value
        ' The same rule as in Apply: empty or non-numeric text gives 0.
        HPTForm.BoxSection(no).FontCharSet = CInt(Val(FontCharSetOpt.Text))
        If FontExOpt.CheckState = CheckState.Checked Then
            HPTForm.BoxSection(no).FontEx = True
        Else
            HPTForm.BoxSection(no).FontEx = False
        End If
        Select Case FSList.SelectedIndex
            Case 0
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 1
                HPTForm.BoxSection(no).FontBold = True
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 2
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = True
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 3
                HPTForm.BoxSection(no).FontBold = True
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = True
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 4
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = True
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 5
                HPTForm.BoxSection(no).FontBold = True
                HPTForm.BoxSection(no).FontItalic = True
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 6
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = True
                HPTForm.BoxSection(no).FontUnderline = True
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 7
                HPTForm.BoxSection(no).FontBold = True
                HPTForm.BoxSection(no).FontItalic = True
                HPTForm.BoxSection(no).FontUnderline = True
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
            Case 8
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = True
            Case 9
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = True
                HPTForm.BoxSection(no).FontWhiteout = False
            Case Else
                HPTForm.BoxSection(no).FontBold = False
                HPTForm.BoxSection(no).FontItalic = False
                HPTForm.BoxSection(no).FontUnderline = False
                HPTForm.BoxSection(no).FontSuperbold = False
                HPTForm.BoxSection(no).FontWhiteout = False
        End Select
        HPTForm.BoxSection(no).Align = AlignList.SelectedIndex
        HPTForm.BoxSection(no).Valign = VAlignList.SelectedIndex

        If (MlutiOpt.CheckState = CheckState.Unchecked) Then
            HPTForm.BoxSection(no).Multiline = False
        Else
            HPTForm.BoxSection(no).Multiline = True
        End If
        If WordOpt.CheckState = CheckState.Unchecked Then
            HPTForm.BoxSection(no).Wordbreak = False
        Else
            HPTForm.BoxSection(no).Wordbreak = True
        End If
        With TextMode
            Select Case TextMode.SelectedIndex
                Case 0
                    HPTForm.BoxSection(no).Text = BoxText.Text
                Case 1
                    HPTForm.BoxSection(no).Text = "filename"
                Case 2
                    HPTForm.BoxSection(no).Text = "basename"
                Case 3
                    HPTForm.BoxSection(no).Text = "directory"
                Case 4
                    HPTForm.BoxSection(no).Text = "pagenum"
                    HPTForm.BoxSection(no).Format = Boxformat.Text
                Case 5
                    HPTForm.BoxSection(no).Text = "date"
                    HPTForm.BoxSection(no).Format = Boxformat.Text
                Case 6
                    HPTForm.BoxSection(no).Text = "timestamp"
                    HPTForm.BoxSection(no).Format = Boxformat.Text
            End Select
        End With
        HPTForm.BoxSection(no).TextColor = FColor.Text
        Me.Close()
        ' DoEvents after Close lets pending window messages, such as the repaint of the area the
        ' dialog covered, run before the preview is refreshed.
        System.Windows.Forms.Application.DoEvents()
        If ExecApply Then
            pobjHPT.RefreshPreview()
        End If
    End Sub

    ''' <summary>
    ''' Enables the text or format field to suit the chosen mode and fills them from the active box
    ''' record. Mode 0 reloads the stored Text, modes 1 to 3 disable both fields, and modes 4 to 6
    ''' load the stored Format. Load depends on this handler firing when it sets
    ''' TextMode.SelectedIndex.
    ''' </summary>
    Private Sub TextMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextMode.SelectedIndexChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
        Select Case TextMode.SelectedIndex
            Case 0
                BoxText.Text = HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).Text
                BoxText.Enabled = True
                ' Enabled fields take FColor's back colour and disabled ones take WordOpt's, the
                ' same borrowing used in TransOpt_CheckedChanged.
                BoxText.BackColor = Me.FColor.BackColor
                Label15.Enabled = True
                Boxformat.Enabled = True
                Boxformat.BackColor = Me.FColor.BackColor
                Label11.Enabled = True
            Case 1, 2, 3
                BoxText.Enabled = False
                BoxText.BackColor = Me.WordOpt.BackColor
                Label15.Enabled = False
                Boxformat.Enabled = False
                Boxformat.BackColor = Me.WordOpt.BackColor
                Label11.Enabled = False
            Case 4
                ' When the record has no Format yet, page-number mode offers the default pattern
                ' "- n -"; a box switched from literal text to page numbers therefore starts with
                ' that pattern.
                Boxformat.Text = HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).Format
                If Len(Boxformat.Text) = 0 Then
                    Boxformat.Text = "- n -"
                End If
                BoxText.Enabled = False
                BoxText.BackColor = Me.WordOpt.BackColor
                Label15.Enabled = False
                Boxformat.Enabled = True
                Boxformat.BackColor = Me.FColor.BackColor
                Label11.Enabled = True
            Case 5, 6
                ' Date and timestamp share one default pattern, used only when the stored Format
                ' is empty.
                Boxformat.Text = HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).Format
                If Len(Boxformat.Text) = 0 Then
                    Boxformat.Text = "YYYY年MM月DD日（W曜日）hh:mm:ss"
                End If
                BoxText.Enabled = False
                BoxText.BackColor = Me.WordOpt.BackColor
                Label15.Enabled = False
                Boxformat.Enabled = True
                Boxformat.BackColor = Me.FColor.BackColor
                Label11.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Changing the vertical alignment counts as an edit, matching AlignList.
    ''' </summary>
    Private Sub VAlignList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VAlignList.SelectedIndexChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Word-break changes count as edits; the flag is stored as Wordbreak by Apply and OK.
    ''' </summary>
    Private Sub WordOpt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WordOpt.CheckStateChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With Me.FontDialog
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Load fills this box from the stored FontCharSet number, so opening the dialog also raises
    ''' this handler before Apply is reset.
    ''' </summary>
    Private Sub FontCharSetOpt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontCharSetOpt.TextChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Toggling the drawing-method option counts as an edit; it is stored as FontEx.
    ''' </summary>
    Private Sub FontExOpt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontExOpt.CheckStateChanged
        If ASetKey.Enabled = False Then
            ASetKey.Enabled = True
        End If
    End Sub

End Class
