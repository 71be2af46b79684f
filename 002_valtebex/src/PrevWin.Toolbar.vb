' Handles the toolbar, menus, page-number box and zoom box of the print preview/edit window, all
' working on state kept in MainCode. That state includes the current page (pintAPage, bounded by
' pintMinPage and pintMaxPage), the zoom factor ViewPar and the template's active selection in
' pobjHPT. In that selection ActiveBodyIndex is checked before ActiveBoxIndex, and -1 means
' nothing is selected. Most handlers follow the same order: change the shared state, rebuild the
' page with pobjPRINTER.CreatePaper or MainCode.ResizePaperSize, refresh Paper, redraw the
' selection outline with ShowBoxLine, then enable or disable toolbar items to match. Closing
' actions first record in MainCode.pamActionMode why the window was closed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class PrevWin
    Inherits System.Windows.Forms.Form

    '--> 2006.03.08① ToolBarの状態保存用変数──────────────-
    '<---

    '--> 2006.03.08② マップから追加のためのフラグ
    '<---

    Private mbolWheelAtBottom As Boolean

    ''' <summary>
    ''' Dispatches on the clicked item's Name, so toolbar items are matched by their Name strings
    ''' here and in every Items(...) lookup below; renaming an item silently breaks its case.
    ''' </summary>
    Private Sub ToolBar_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolBar.ItemClicked
        Select Case e.ClickedItem.Name
            ' Ending the preview leaves pamActionMode as it already was, unlike the three closing
            ' cases below, which set it first.
            Case "TB_END"        '終了…印刷プレビュー(編集)の終了
                Me.Close()

            Case "TB_EDITMODE", "TB_PREVMODE"  'プレビューモード切替え…
                ' The mode must be stored before Close so that it is already set when the window
                ' closes.
                MainCode.pamActionMode = MainCode.PWAM.CHANGEMODE
                Me.Close()

            Case "TB_PRINT"      '印刷…印刷プレビュー(編集)のもの故印刷終了後、印刷プレビュー(編集)を閉じる
                MainCode.pamActionMode = MainCode.PWAM.PRINTCLICK
                Me.Close()

            Case "TB_PREPRINT"   'プレビュー印刷…編集モードの場合は、その編集しているページだけ印刷する
                MainCode.pamActionMode = MainCode.PWAM.PREVPRINTCLICK
                Me.Close()

            Case "TB_PROP"       'プロパティ…
                ' Reuses the menu handlers by calling them directly with the menu item as sender,
                ' so toolbar and menu share one code path.
                Call mBoxPro_Click(Me.mBoxPro, New System.EventArgs())

            Case "TB_GOMI"       'ゴミ箱…
                Call mBoxDelete_Click(Me.mBoxDelete, New System.EventArgs())

            Case "TB_DOC"        '文書…
                ' The flag is True only for the duration of this call; it makes mBoxAdd_Click
                ' place the new item at the visible top-left of the paper instead of at
                ' CPointX/CPointY.
                mbolAddBoxFlg = True
                Call mBoxAdd_Click(Me.mBoxAdd, New System.EventArgs())
                ' Reset straight away so that a later menu-driven add uses the stored point again.
                mbolAddBoxFlg = False

            Case "TB_HELP"       'ヘルプ
                Help.ShowHelp(Me, MainCode.pstrHTMLHelpPath)

            Case "TB_SETUP"      'キー設定機能
                ' A fresh dialog is created each time, replacing any earlier instance.
                MainCode.pfrmKeyConfWin = Nothing
                MainCode.pfrmKeyConfWin = New KeyConfWin
                MainCode.pfrmKeyConfWin.ShowDialog()
                ' Once the key settings dialog closes, the tooltips are rebuilt so they show the
                ' new shortcut keys. Preview mode shows keys 0 and 1 (print, preview print) and
                ' edit mode shows keys 2 and 3 (undo, redo), because only those buttons matter in
                ' each mode.
                Select Case MainCode.pintPrevShowMode
                    Case MainCode.PSM.SHOWMODE_PREV
                        Me.ToolBar.Items("TB_PRINT").ToolTipText = "印刷実行 (" & MainCode.MakeKeyChr(0) & ")"
                        Me.ToolBar.Items("TB_PREPRINT").ToolTipText = "プレビュー印刷 (" & MainCode.MakeKeyChr(1) & ")"
                    Case MainCode.PSM.SHOWMODE_EDIT
                        Me.ToolBar.Items("TB_UNDO").ToolTipText = "元に戻す (" & MainCode.MakeKeyChr(2) & ")"
                        Me.ToolBar.Items("TB_REDO").ToolTipText = "やり直し (" & MainCode.MakeKeyChr(3) & ")"
                End Select
            ' Reloads the template in UNDO mode and then rebuilds the current page. The page
            ' number is read back from the TB_PAGENO text rather than pintAPage.
            Case "TB_UNDO"       '元に戻す…一回の操作のみ( Z キー)
                'Monodialogの現状を元に戻す
                MainCode.pobjHPT.LoadHPT(MainCode.pobjHM.PrintTemplate, HPTCls.HPTREADMODE.UNDO)
                ' CInt on the page box text assumes it holds a number, which PageNo_KeyPress
                ' enforces on Enter.
                MainCode.pobjPRINTER.CreatePaper(HPTCode.HPTForm.DeviceSection.PaperWidthMM, HPTCode.HPTForm.DeviceSection.PaperHeightMM, CInt(ToolBar.Items("TB_PAGENO").Text))         '用紙の再設定を行う

                'Monodialogの表示上の問題
                If (Me.VBarTop.Visible = True) Then
                    '本文モードだった場合
                    If MainCode.pobjHPT.ActiveBodyIndex <> -1 Then
                        Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBodyIndex, MainCode.SBLSM.Show, True)  'Boxラインを表示するためのルーチンを実行する
                    ElseIf MainCode.pobjHPT.ActiveBoxIndex <> -1 Then
                        Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBoxIndex, MainCode.SBLSM.Show, False)  'Boxラインを表示するためのルーチンを実行する
                    End If
                Else
                    'ボックスモードひだった場合
                    Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBoxIndex, MainCode.SBLSM.Hide, False)  'Boxラインを表示するためのルーチンを実行する
                End If
                ' Repaint only after the outline state is set, so the reloaded template is drawn
                ' together with its selection.
                Me.Paper.Refresh()

                'ToolBarの修正
                If Me.VBarTop.Visible Then
                    '本文モードだった場合
                    If MainCode.pobjHPT.ActiveBodyIndex <> -1 Then
                        If MainCode.pobjHPT.ActiveBodyIndex = 1 Then
                            Me.ToolBar.Items("TB_GOMI").Enabled = False
                            Me.ToolBar.Items("TB_PROP").Enabled = True
                        Else
                            Me.ToolBar.Items("TB_GOMI").Enabled = True
                            Me.ToolBar.Items("TB_PROP").Enabled = True
                        End If
                    ElseIf MainCode.pobjHPT.ActiveBoxIndex <> -1 Then
                        Me.ToolBar.Items("TB_GOMI").Enabled = True
                        Me.ToolBar.Items("TB_PROP").Enabled = True
                    End If
                Else
                    'ボックスモードだった場合
                    Me.ToolBar.Items("TB_DOC").Enabled = True
                    Me.ToolBar.Items("TB_GOMI").Enabled = False
                    Me.ToolBar.Items("TB_PROP").Enabled = False
                End If

            ' Same sequence as TB_UNDO but reloads in REDO mode; changes to the redraw or toolbar
            ' steps must be kept in step between the two cases.
            Case "TB_REDO"       'やり直し…一回の元に戻す操作を再実行( Y キー)
                'Monodialogの現状をやり直し
                MainCode.pobjHPT.LoadHPT(MainCode.pobjHM.PrintTemplate, HPTCls.HPTREADMODE.REDO)
                MainCode.pobjPRINTER.CreatePaper(HPTCode.HPTForm.DeviceSection.PaperWidthMM, HPTCode.HPTForm.DeviceSection.PaperHeightMM, CInt(ToolBar.Items("TB_PAGENO").Text))         '用紙の再設定を行う

                'Monodialogの表示上の問題
                If (Me.VBarTop.Visible = True) Then
                    '本文モードだった場合
                    If MainCode.pobjHPT.ActiveBodyIndex <> -1 Then
                        Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBodyIndex, MainCode.SBLSM.Show, True)  'Boxラインを表示するためのルーチンを実行する
                    ElseIf MainCode.pobjHPT.ActiveBoxIndex <> -1 Then
                        Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBoxIndex, MainCode.SBLSM.Show, False)  'Boxラインを表示するためのルーチンを実行する
                    End If
                Else
                    'ボックスモードひだった場合
                    Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBoxIndex, MainCode.SBLSM.Hide, False)  'Boxラインを表示するためのルーチンを実行する
                End If
                Me.Paper.Refresh()

                'ToolBarの修正
                If Me.VBarTop.Visible Then
                    '本文モードだった場合
                    If MainCode.pobjHPT.ActiveBodyIndex <> -1 Then
                        If MainCode.pobjHPT.ActiveBodyIndex = 1 Then
                            Me.ToolBar.Items("TB_GOMI").Enabled = False
                            Me.ToolBar.Items("TB_PROP").Enabled = True
                        Else
                            Me.ToolBar.Items("TB_GOMI").Enabled = True
                            Me.ToolBar.Items("TB_PROP").Enabled = True
                        End If
                    ElseIf MainCode.pobjHPT.ActiveBoxIndex <> -1 Then
                        Me.ToolBar.Items("TB_GOMI").Enabled = True
                        Me.ToolBar.Items("TB_PROP").Enabled = True
                    End If
                Else
                    'ボックスモードだった場合
                    Me.ToolBar.Items("TB_DOC").Enabled = True
                    Me.ToolBar.Items("TB_GOMI").Enabled = False
                    Me.ToolBar.Items("TB_PROP").Enabled = False
                End If

            Case "TB_PREVMODE", "TB_EDITMODE"  '印刷プレビューモード…
                MainCode.pamActionMode = MainCode.PWAM.CHANGEMODE
                Me.Close()

            ' Moves one page back only when above the minimum, then rebuilds and repaints that
            ' page.
            Case "TB_PAGEDOWN"   '一ページ下へ(=前ページ)
                If MainCode.pintAPage > MainCode.pintMinPage Then
                    MainCode.pintAPage = MainCode.pintAPage - 1
                    ToolBar.Items("TB_PAGENO").Text = CStr(MainCode.pintAPage)
                    MainCode.pobjPRINTER.CreatePaper(HPTCode.HPTForm.DeviceSection.PaperWidthMM, HPTCode.HPTForm.DeviceSection.PaperHeightMM, MainCode.pintAPage)
                    Me.Paper.Refresh()
                End If
                ' Button states are reset even when no move happened. For example, at page 1 with
                ' minimum 1, back and first are disabled and next and last are enabled.
                If MainCode.pintAPage <= MainCode.pintMinPage Then
                    ToolBar.Items("TB_PAGEDOWN").Enabled = False
                    ToolBar.Items("TB_PAGEUP").Enabled = True
                    ToolBar.Items("TB_PAGETOP").Enabled = False
                    ToolBar.Items("TB_PAGEEND").Enabled = True
                Else
                    ToolBar.Items("TB_PAGEDOWN").Enabled = True
                    ToolBar.Items("TB_PAGEUP").Enabled = True
                    ToolBar.Items("TB_PAGETOP").Enabled = True
                    ToolBar.Items("TB_PAGEEND").Enabled = True
                End If

            ' Mirror of TB_PAGEDOWN: moves forward only while below pintMaxPage.
            Case "TB_PAGEUP"    '一ページ上へ(=次ページ)
                If MainCode.pintAPage < MainCode.pintMaxPage Then
                    MainCode.pintAPage = MainCode.pintAPage + 1
                    ToolBar.Items("TB_PAGENO").Text = CStr(MainCode.pintAPage)
                    MainCode.pobjPRINTER.CreatePaper(HPTCode.HPTForm.DeviceSection.PaperWidthMM, HPTCode.HPTForm.DeviceSection.PaperHeightMM, MainCode.pintAPage)
                    Me.Paper.Refresh()
                End If
                ' At the last page the next and last buttons are disabled; otherwise all four
                ' navigation buttons are enabled.
                If MainCode.pintAPage >= MainCode.pintMaxPage Then
                    ToolBar.Items("TB_PAGEDOWN").Enabled = True
                    ToolBar.Items("TB_PAGEUP").Enabled = False
                    ToolBar.Items("TB_PAGETOP").Enabled = True
                    ToolBar.Items("TB_PAGEEND").Enabled = False
                Else
                    ToolBar.Items("TB_PAGEDOWN").Enabled = True
                    ToolBar.Items("TB_PAGEUP").Enabled = True
                    ToolBar.Items("TB_PAGETOP").Enabled = True
                    ToolBar.Items("TB_PAGEEND").Enabled = True
                End If

            ' Jumps straight to pintMinPage, for example from page 7 to page 1, with one rebuild
            ' instead of one per page.
            Case "TB_PAGETOP"    '先頭ページへ
                If MainCode.pintAPage > MainCode.pintMinPage Then
                    MainCode.pintAPage = MainCode.pintMinPage
                    ToolBar.Items("TB_PAGENO").Text = CStr(MainCode.pintAPage)
                    MainCode.pobjPRINTER.CreatePaper(HPTCode.HPTForm.DeviceSection.PaperWidthMM, HPTCode.HPTForm.DeviceSection.PaperHeightMM, MainCode.pintAPage)
                    Me.Paper.Refresh()
                End If
                If MainCode.pintAPage <= MainCode.pintMinPage Then
                    ToolBar.Items("TB_PAGEDOWN").Enabled = False
                    ToolBar.Items("TB_PAGEUP").Enabled = True
                    ToolBar.Items("TB_PAGETOP").Enabled = False
                    ToolBar.Items("TB_PAGEEND").Enabled = True
                Else
                    ToolBar.Items("TB_PAGEDOWN").Enabled = True
                    ToolBar.Items("TB_PAGEUP").Enabled = True
                    ToolBar.Items("TB_PAGETOP").Enabled = True
                    ToolBar.Items("TB_PAGEEND").Enabled = True
                End If

            ' Jumps straight to pintMaxPage; the button states that follow match those of
            ' TB_PAGEUP at the last page.
            Case "TB_PAGEEND"    '最後尾ページへ
                If MainCode.pintAPage < MainCode.pintMaxPage Then
                    MainCode.pintAPage = MainCode.pintMaxPage
                    ToolBar.Items("TB_PAGENO").Text = CStr(MainCode.pintAPage)
                    MainCode.pobjPRINTER.CreatePaper(HPTCode.HPTForm.DeviceSection.PaperWidthMM, HPTCode.HPTForm.DeviceSection.PaperHeightMM, MainCode.pintAPage)
                    Me.Paper.Refresh()
                End If
                If MainCode.pintAPage >= MainCode.pintMaxPage Then
                    ToolBar.Items("TB_PAGEDOWN").Enabled = True
                    ToolBar.Items("TB_PAGEUP").Enabled = False
                    ToolBar.Items("TB_PAGETOP").Enabled = True
                    ToolBar.Items("TB_PAGEEND").Enabled = False
                Else
                    ToolBar.Items("TB_PAGEDOWN").Enabled = True
                    ToolBar.Items("TB_PAGEUP").Enabled = True
                    ToolBar.Items("TB_PAGETOP").Enabled = True
                    ToolBar.Items("TB_PAGEEND").Enabled = True
                End If
        End Select
    End Sub

#Region "メニューの処理"
    ''' <summary>
    ''' Asks AddSelectWin whether to add a box or a body frame, claims the first free slot of that
    ''' kind, sets its position, makes it the active selection and updates outline and toolbar.
    ''' </summary>
    Private Sub mBoxAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mBoxAdd.Click
        ' FindFlg stays True for the rest of the method when a body frame was chosen, and every
        ' later branch tests it.
        Dim FindFlg As Boolean '本文格か別枠の場合Trueが入る
        Dim msng_GotoX As Double
        Dim msng_GotoY As Double
        Dim mint_InsertPos As Integer

        FindFlg = False
        mint_InsertPos = 0
        msng_GotoX = 0
        msng_GotoY = 0

        ' The handler below logs the error and resumes at the statement after the failing one, so
        ' the method carries on after a logged error.
        On Error GoTo Err_mBoxAdd_Click

        MainCode.pfrmAddSelectWin = Nothing
        MainCode.pfrmAddSelectWin = New AddSelectWin
        ' The result is preset to -1 so that closing the dialog without a choice reads as a
        ' cancel.
        MainCode.pintAddBoxResult = -1
        MainCode.pfrmAddSelectWin.ShowDialog()                          '文書追加…

        Select Case MainCode.pintAddBoxResult
            Case -1                                                   'キャンセルされた
                Exit Sub
            ' A box slot counts as free when its Cx is 0. Slots 1 to 100 are searched, and if all
            ' are taken the loop ends with the index at 101.
            Case 0
                FindFlg = False
                mint_InsertPos = 1
                Do
                    If (HPTCode.HPTForm.BoxSection(mint_InsertPos).Cx = 0) Then                         '一番最初に見つかったデータの部分に追加する
                        Exit Do
                    End If
                    mint_InsertPos = mint_InsertPos + 1
                Loop Until mint_InsertPos > 100
            ' A body slot is free when AttachFlg is False. Slots 1 to 40 are searched, and if all
            ' are attached the loop ends with the index at 41.
            Case 1
                FindFlg = True
                mint_InsertPos = 1
                Do
                    If (HPTCode.HPTForm.BodySection(mint_InsertPos).AttachFlg = False) Then             '一番最初に見つかったデータの部分に追加する
                        Exit Do
                    End If
                    mint_InsertPos = mint_InsertPos + 1
                Loop Until mint_InsertPos > 40
        End Select

        ' ViewPar is used as a divisor below, so a zero value is first replaced from the zoom box;
        ' for example "150%" gives Val 150 and a factor of 1.5.
        If MainCode.ViewPar = 0 Then
            MainCode.ViewPar = Val(ToolBar.Items("TB_PARLIST").Text) / 100
        End If

        ' Paperの中。PicEditの中に配置されるように指定する。

        If (mbolAddBoxFlg = True) Then
            ' When the paper is scrolled left (negative Left), the hidden pixels are converted to
            ' mm and added to the left margin, so the new item lands at the visible edge. For
            ' example, Left = -200 adds the mm length of 200 pixels at pintPaperDPI.
            If Me.Paper.Left < 0 Then
                msng_GotoX = HPTCode.HPTForm.DeviceSection.MinMarginLeftMM + MainCode.pobjMF.PixelToMill(0 - Me.Paper.Left, MainCode.pintPaperDPI) '移動する距離x
            Else
                msng_GotoX = HPTCode.HPTForm.DeviceSection.MinMarginLeftMM
            End If

            If Me.Paper.Top < 0 Then
                msng_GotoY = HPTCode.HPTForm.DeviceSection.MinMarginTopMM + MainCode.pobjMF.PixelToMill(0 - Me.Paper.Top, MainCode.pintPaperDPI) '移動する距離y
            Else
                msng_GotoY = HPTCode.HPTForm.DeviceSection.MinMarginTopMM
            End If
        Else
            ' The stored point is in zoomed screen pixels, so it is divided by ViewPar before
            ' conversion; for example CPointX 300 at ViewPar 1.5 becomes 200 pixels, then mm.
            msng_GotoX = MainCode.pobjMF.PixelToMill(CInt(CPointX * (1 / MainCode.ViewPar)), MainCode.pintPaperDPI) '移動する距離x
            msng_GotoY = MainCode.pobjMF.PixelToMill(CInt(CPointY * (1 / MainCode.ViewPar)), MainCode.pintPaperDPI) '移動する距離y
            ' Clamped so that the item never starts inside the printer's minimum margins.
            If msng_GotoX < HPTCode.HPTForm.DeviceSection.MinMarginLeftMM Then
                msng_GotoX = HPTCode.HPTForm.DeviceSection.MinMarginLeftMM
            End If
            If msng_GotoY < HPTCode.HPTForm.DeviceSection.MinMarginTopMM Then
                msng_GotoY = HPTCode.HPTForm.DeviceSection.MinMarginTopMM
            End If
        End If

        If (FindFlg = True) Then '本文枠なら
            ' A body frame only receives a position and is marked attached; its other settings are
            ' left as they were.
            With HPTCode.HPTForm.BodySection(mint_InsertPos)
                .X = msng_GotoX
                .Y = msng_GotoY
                .AttachFlg = True
            End With
            MainCode.pobjHPT.ActiveBodyIndex = mint_InsertPos
            MainCode.pobjHPT.ActiveBoxIndex = -1
        Else    '本文枠でなければ
            ' A new box gets fixed defaults: size 30 by 30, white filled background, black frame,
            ' a numbered placeholder text and this form's font.
            With HPTCode.HPTForm.BoxSection(mint_InsertPos)
                .X = msng_GotoX
                .Y = msng_GotoY
                .Cx = 30
                .Cy = 30
                .Text = "ボックス No." & mint_InsertPos '見つかった場所に代入
                .Align = 0
                .BGColor = "FFFFFF"
                .BGMode = True
                .FontBold = False
                .FontItalic = False
                .FontName = Me.Font.Name
                .FontSize = Me.Font.SizeInPoints
                .FontCharSet = 128
                .FontSuperbold = False
                .FontUnderline = False
                .FontWhiteout = False
                .Format = ""
                .FrameColor = "000000"
                .FrameLine = 0.0#
                .Multiline = False
                .Valign = 0
                .Wordbreak = False
                .FontEx = False
            End With
            ' Only one of the two active indexes is set at a time; the other is set to -1 so that
            ' the body-first checks elsewhere pick the new item.
            MainCode.pobjHPT.ActiveBoxIndex = CShort(mint_InsertPos)
            MainCode.pobjHPT.ActiveBodyIndex = -1
        End If
        ' The preview is refreshed before the outline is drawn, so the outline sits on the updated
        ' page.
        MainCode.pobjHPT.RefreshPreview()
        If (FindFlg = True) Then
            Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBodyIndex, MainCode.SBLSM.Show, FindFlg) 'BOX表示ラインの表示
        Else
            Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBoxIndex, MainCode.SBLSM.Show, FindFlg) 'BOX表示ラインの表示
        End If

        With Me.ToolBar
            ' Delete is disabled only when body 1 was the slot filled, which can only happen when
            ' slot 1 was unattached.
            If (MainCode.pobjHPT.ActiveBodyIndex = 1) Then
                .Items("TB_GOMI").Enabled = False
            Else
                .Items("TB_GOMI").Enabled = True
            End If
            .Items("TB_PROP").Enabled = True
        End With

        Exit Sub
' Logs the method name with the error number and text; Resume Next then goes back to the statement
' after the one that failed.
Err_mBoxAdd_Click:
        MainCode.pobjMF.InfoErrorLog("PrevWin:mBoxAdd_Click(" & CStr(Err.Number) & ":" & Err.Description & ")")
        Resume Next
    End Sub

    ''' <summary>
    ''' Deletes the active item after a Yes from the user; body is checked before box, the same
    ''' order used throughout.
    ''' </summary>
    Private Sub mBoxDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mBoxDelete.Click
        Dim strMessageText As String = ""
        Dim strTitleText As String = ""

        If (MainCode.pobjHPT.ActiveBodyIndex <> -1) Then
            ' Body 1 is never deleted; the user only gets a notice.
            If MainCode.pobjHPT.ActiveBodyIndex = 1 Then
                strMessageText = "指定された本文BOXは削除する事が出来ません。"
                strTitleText = "本文BOXの削除"
                MsgBox(strMessageText, vbInformation, strTitleText)
            Else
                strMessageText = "指定された本文BOXを削除してもよろしいですか？"
                strTitleText = "本文BOXの削除"
                ' Only Yes deletes; No and Cancel both leave the item and toolbar unchanged.
                If (MsgBoxResult.Yes = MsgBox(strMessageText, vbYesNoCancel + vbQuestion, strTitleText)) Then
                    ' The True argument tells DeleteBoxSection that the index refers to a body
                    ' frame.
                    MainCode.pobjHPT.DeleteBoxSection(MainCode.pobjHPT.ActiveBodyIndex, True)   'BoxSectionの直接削除
                    ' After the delete nothing is selected, so delete and properties are disabled
                    ' and adding is enabled again.
                    With Me.ToolBar
                        .Items("TB_DOC").Enabled = True
                        .Items("TB_GOMI").Enabled = False
                        .Items("TB_PROP").Enabled = False
                    End With
                    Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBoxIndex, MainCode.SBLSM.Hide, True)    'Boxラインの固定表示 1 アクティブ枠の消去
                End If
            End If
        ElseIf MainCode.pobjHPT.ActiveBoxIndex <> -1 Then
            strMessageText = "指定されたBOXを削除してもよろしいですか？"
            strTitleText = "BOXの削除"
            If (MsgBoxResult.Yes = MsgBox(strMessageText, vbYesNoCancel + vbQuestion, strTitleText)) Then
                ' False marks the index as a box rather than a body frame.
                MainCode.pobjHPT.DeleteBoxSection(MainCode.pobjHPT.ActiveBoxIndex, False)   'BoxSectionの直接削除
                With Me.ToolBar
                    .Items("TB_DOC").Enabled = True
                    .Items("TB_GOMI").Enabled = False
                    .Items("TB_PROP").Enabled = False
                End With
                Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBoxIndex, MainCode.SBLSM.Hide, False)    'Boxラインの固定表示 1 アクティブ枠の消去
            End If

        End If
    End Sub

    ''' <summary>
    ''' Chooses the properties dialog from the current selection: body 1 opens BodyProWin, other
    ''' bodies SubBodyProWin, a box BoxProWin. With nothing selected it does nothing.
    ''' </summary>
    Private Sub mBoxPro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mBoxPro.Click
        If (MainCode.pobjHPT.ActiveBodyIndex <> -1) Then
            If MainCode.pobjHPT.ActiveBodyIndex = 1 Then
                MainCode.pfrmBodyProWin = Nothing
                MainCode.pfrmBodyProWin = New BodyProWin
                MainCode.pfrmBodyProWin.ShowDialog()
            Else
                MainCode.pfrmSubBodyProWin = Nothing
                MainCode.pfrmSubBodyProWin = New SubBodyProWin
                MainCode.pfrmSubBodyProWin.ShowDialog()
            End If
        ElseIf (MainCode.pobjHPT.ActiveBoxIndex <> -1) Then
            MainCode.pfrmBoxProWin = Nothing
            MainCode.pfrmBoxProWin = New BoxProWin
            MainCode.pfrmBoxProWin.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Only Enter changes the page. Digits and Backspace fall through as ordinary typing; any other
    ''' character is dropped.
    ''' </summary>
    Private Sub PageNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Holds the typed page number after it has been clamped to the valid range.
        Dim tint As Integer
        Dim PageNo As ToolStripTextBox
        ' Lookup by name; the cast from ToolStripItem relies on Option Strict Off.
        PageNo = ToolBar.Items("TB_PAGENO")
        '数値のみを入力させる処理
        Select Case e.KeyChar
            Case "0" To "9"
            Case vbBack                 'BackSpace Keyのチェック
            ' On Enter, the trimmed text is turned into a number and clamped. For example, with
            ' pages 1 to 10, "0" becomes 1 and "25" becomes 10.
            Case Chr(13)
                With PageNo
                    Dim strbuf As String = Trim(.Text)
                    ' An empty box is refilled with the current page, but the clamp below still
                    ' uses the trimmed text read earlier.
                    If Len(strbuf) = 0 Then .Text = MainCode.pintAPage   'ページが空ならページ番号を戻す
                    tint = Val(strbuf)
                    Select Case tint
                        Case Is <= 0
                            tint = MainCode.pintMinPage
                            .Text = tint
                        Case Is < MainCode.pintMinPage
                            tint = MainCode.pintMinPage
                            .Text = tint
                        ' Only out-of-range values rewrite the box; values already in range keep
                        ' what the user typed.
                        Case Is > MainCode.pintMaxPage
                            tint = MainCode.pintMaxPage
                            .Text = tint
                        Case Else
                    End Select
                    MainCode.pintAPage = tint
                    ' Selects all of the text so the next page number typed replaces it.
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                    ' The page is rebuilt from the box text, which by now matches tint.
                    MainCode.pobjPRINTER.CreatePaper(HPTCode.HPTForm.DeviceSection.PaperWidthMM, HPTCode.HPTForm.DeviceSection.PaperHeightMM, CInt(.Text))         '用紙の再設定を行う
                    Paper.Refresh()
                End With
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Selects the whole page number when the box gets focus, so typing replaces it instead of
    ''' appending.
    ''' </summary>
    Private Sub PageNo_GotFocus()
        Dim PageNo As ToolStripTextBox = ToolBar.Items("TB_PAGENO")
        With PageNo
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Refreshes the status bar's page display from MainCode.
    ''' </summary>
    Private Sub PageNo_Click()
        MainCode.ChangeStatusPagePanel()                               '現在のページを左のステータスに表示する
    End Sub

    ''' <summary>
    ''' Same refresh as PageNo_Click, so the status bar follows edits to the box.
    ''' </summary>
    Private Sub PageNo_Changed()
        MainCode.ChangeStatusPagePanel()                               '現在のページを左のステータスに表示する
    End Sub

    ''' <summary>
    ''' Accepts digits, Backspace, "%" and "&amp;". On Enter it parses the zoom percentage, clamps
    ''' it, stores it in ViewPar and rescales the page. Other characters are not marked handled, so
    ''' they still reach the box.
    ''' </summary>
    Private Sub ParList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        On Error GoTo Err_Prev_PL_KeyPress
        Dim OldPar As Double
        Dim tint As Integer
        Dim ParList As ToolStripComboBox
        ParList = ToolBar.Items("TB_PARLIST")
        ' Built before any work so that the error log can show which key was being handled.
        Dim ErrCode As String = "W:PL_KP(" & e.KeyChar & ")"
        '数値のみを入力させる処理
        Select Case e.KeyChar
            Case "0" To "9"
            Case vbBack                 'BackSpace Keyのチェック
            Case "%"                    '%Keyのチェック
            Case "&"                    '&Keyのチェック
            Case Chr(13)
                ' The previous factor is kept so that the error handler can put the box back to a
                ' value that works.
                OldPar = MainCode.ViewPar 'なんの為かな？
                With ParList
                    Dim sstr As String = Trim(.Text)
                    ' Text from "%" onward is dropped and then only the first three characters are
                    ' kept; for example "125%" gives "125" and "1234" gives "123".
                    tint = InStr(1, sstr, "%", CompareMethod.Text)
                    If tint <> 0 Then
                        sstr = VB.Left(sstr, tint - 1)
                    End If
                    If Len(sstr) > 3 Then
                        sstr = VB.Left(sstr, 3)
                    End If
                    tint = Val(sstr)
                    ' Values under 50 become "50%" and values over MAX_PAR become "400%".
                    ' Otherwise the digits are shown again with "%", so "125" gives ViewPar 1.25.
                    If tint < 50 Then
                        .Text = "50%"
                    ElseIf tint > MainCode.MAX_PAR Then
                        .Text = "400%"
                    Else
                        .Text = sstr & "%"
                    End If
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                    MainCode.ViewPar = Val(.Text) / 100.0#
                    ' Scroll bars are resized before the paper is resized and repainted, the
                    ' opposite order to ParList_SelectedIndexChanged.
                    ResizeScrollBar()           '用紙表示のサイズでスクロールバーの再設定
                    MainCode.ResizePaperSize()    '用紙サイズを設定する
                    Paper.Refresh()
                    Cursor.Current = Cursors.Default
                    ' Lets the repaint and cursor change take effect before the key event returns.
                    System.Windows.Forms.Application.DoEvents()
                End With
            Case Else
        End Select
        Exit Sub
' There is no Resume, so the method ends here after logging and restoring the old zoom text; for
' example an OldPar of 1.5 shows "150%".
Err_Prev_PL_KeyPress:
        MainCode.pobjMF.InfoErrorLog(ErrCode & " ErrNo=" & CStr(Err.Number) & " ErrMes=" & Err.Description)
        ParList.Text = CStr(OldPar * 100.0#) & "%"     '次の操作をあらかじめ有効にしておく
    End Sub

    Private Sub ParList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    ''' <summary>
    ''' Records the zoom box as AControl when it receives focus.
    ''' </summary>
    Private Sub ParList_GotFocus()
        AControl = ToolBar.Items("TB_PARLIST")
    End Sub

    ''' <summary>
    ''' Applies a zoom picked from the list: "200%" gives 2.0. Then it resizes the paper, redraws
    ''' the selection outline for the current mode, and resets the scroll bars and paper position.
    ''' </summary>
    Private Sub ParList_SelectedIndexChanged()
        Try
            MainCode.ViewPar = Val(ToolBar.Items("TB_PARLIST").Text) / 100.0#
            MainCode.ResizePaperSize()    '用紙サイズを設定する
            ' The repaint is skipped while mbolLoadFlg is True; the resize and outline steps still
            ' run.
            If mbolLoadFlg = False Then
                Paper.Refresh()                                        'プレビュー用紙描画
            End If
            If Me.VBarTop.Visible Then
                '本文モードだった場合
                If MainCode.pobjHPT.ActiveBodyIndex <> -1 Then
                    Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBodyIndex, MainCode.SBLSM.Show, True)  'Boxラインを表示するためのルーチンを実行する
                ElseIf MainCode.pobjHPT.ActiveBoxIndex <> -1 Then
                    Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBoxIndex, MainCode.SBLSM.Show, False)  'Boxラインを表示するためのルーチンを実行する
                End If
            Else
                Call MainCode.ShowBoxLine(MainCode.pobjHPT.ActiveBoxIndex, MainCode.SBLSM.Hide, False)  'Boxラインを表示するためのルーチンを実行する
            End If

            Call ResizeScrollBar()           '用紙表示のサイズでスクロールバーの再設定
            Call MainCode.ResetPaperPos()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            ' Any failure in the sequence is logged with the "PLSIC:" prefix and the remaining
            ' steps are skipped.
            MainCode.pobjMF.InfoErrorLog("PLSIC:" & ex.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Clears the shared MainCode reference to this window once the form has closed.
    ''' </summary>
    Private Sub PrevWin_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'この事形で呼ばれるから、Formが閉じるって事だよね？
        MainCode.pfrmPrevWin = Nothing
    End Sub
End Class
