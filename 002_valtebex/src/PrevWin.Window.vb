' Runs the preview/edit window: Load sizes the window, creates the page image, sets up the margin
' bars and wires toolbar and bar handlers, and it must finish before the scroll and wheel handlers
' have a page to move. The scrollbars and mouse wheel move the Paper control inside MainPanel and
' redraw the margin line around the active body or box, which pobjHPT tracks as ActiveBodyIndex
' and ActiveBoxIndex (-1 means none). On closing, the zoom is saved and the template file is
' compared with pstrOriginalBuffer to decide whether edits are kept, rolled back or the close is
' cancelled. The flags mbolLoadFlg, MBFlg, mbolWheelAtBottom and mbolMDFlg carry state between the
' handlers.
Option Strict Off
Option Explicit On 
Partial Public Class PrevWin
    Inherits System.Windows.Forms.Form

    ' ロード中フラグ
    ' スクロールバー幅
    ' 内部処理用フラグ

    ' コントロールフォーカス用

    Private Sub PrevWin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim strTmp As String
        Dim intTmp As Integer
        Dim strActText As String

        ' FormStyleの保存
        pobjMF.SaveFormStyle(Me, "Software\Evdeza\Valtebex")

        ' レジストリに保存先を設定
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
        pobjMF.RegSection = "Software\Evdeza\Valtebex\Conf"

        ' Val reads only the leading number, so a combo text such as "75%" gives 75 and a
        ' non-numeric text gives 0, which the check below turns into "50%".
        intTmp = CInt(Val(ToolBar.Items.Item("TB_PARLIST").Text))

        strActText = ToolBar.Items.Item("TB_PARLIST").Text
        ' The saved zoom is kept within 50 to MAX_PAR percent; inside that range the combo text is
        ' stored exactly as shown.
        If intTmp < 50 Then
            strActText = "50%"
        End If
        If intTmp > MAX_PAR Then
            strActText = CStr(MAX_PAR) & "%"
        End If
        ' 縮率の保存
        pobjMF.RegistorySave("ParList", strActText)

        strTmp = pobjMF.FileReadAll(pobjHM.PrintTemplate, MyFunction.FILEENCODETYPE.SHIFTJIS)
        ' The text read back is cut at its first null character before the comparison, so trailing
        ' nulls in the file do not count as an edit.
        intTmp = InStr(1, strTmp, vbNullChar)
        If intTmp <> 0 Then
            strTmp = Strings.Left(strTmp, intTmp - 1)
        End If
        ' Equal text means no edit, so only the preview EMF handle and its temporary file are
        ' released and the template file is left as it is.
        If strTmp = pstrOriginalBuffer Then
            ' 編集してない場合、EMFファイル、HPPファイルを削除する
            ' プレビュー用EMFファイル削除
            If pobjPRINTER.EMFHandle <> 0 Then
                DeleteEnhMetaFile(pobjPRINTER.EMFHandle)
            End If
            If pobjMF.FileCheck(pobjPRINTER.TempFileName, intTmp) Then
                pobjMF.FileDelete(pobjPRINTER.TempFileName, MyFunction.FILEDELETEMODE.NoMessage)
            End If
        Else
            ' 編集した場合、保存するか確認する
            strActText = pobjHM.PrintTemplateName & " は更新されています。保存しますか？"
            ' OkCancel (1) Or AbortRetryIgnore (2) gives 3, the Yes/No/Cancel button set, which is
            ' why the cases below test Yes, No and Cancel.
            Select Case MsgBox(strActText, MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, My.Application.Info.Description)
                ' Yes keeps the edited template on disk and only clears the preview EMF and its
                ' temporary file.
                Case MsgBoxResult.Yes
                    ' プレビュー用EMFファイル削除
                    If pobjPRINTER.EMFHandle <> 0 Then
                        DeleteEnhMetaFile(pobjPRINTER.EMFHandle)
                    End If
                    If pobjMF.FileCheck(pobjPRINTER.TempFileName, intTmp) Then
                        pobjMF.FileDelete(pobjPRINTER.TempFileName, MyFunction.FILEDELETEMODE.NoMessage)
                    End If
                ' No rolls the edit back: the preview files are cleared, then the template is
                ' deleted and rewritten from pstrOriginalBuffer in Shift-JIS.
                Case MsgBoxResult.No
                    ' プレビュー用EMFファイル削除
                    If pobjPRINTER.EMFHandle <> 0 Then
                        DeleteEnhMetaFile(pobjPRINTER.EMFHandle)
                    End If
                    If pobjMF.FileCheck(pobjPRINTER.TempFileName, intTmp) Then
                        pobjMF.FileDelete(pobjPRINTER.TempFileName, MyFunction.FILEDELETEMODE.NoMessage)
                    End If
                    ' テンポラリHPPファイルを削除する
                    If pobjMF.FileCheck(pobjHM.PrintTemplate, intTmp) Then
                        pobjMF.FileDelete(pobjHM.PrintTemplate, MyFunction.FILEDELETEMODE.NoMessage)
                    End If
                    ' テンポラリHPPファイルを作成する
                    pobjMF.FileWriteAll(pobjHM.PrintTemplate, pstrOriginalBuffer, MyFunction.FILEENCODETYPE.SHIFTJIS)
                ' Cancel keeps the form open, and no EMF or temporary file is deleted on this
                ' path.
                Case MsgBoxResult.Cancel
                    ' 終了を取り消す
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub PrevWin_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ReSizeWindow((Me))
    End Sub

    Private Sub MainPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainPanel.Resize
        ' Any error while placing the scrollbars, centring the page or drawing the margin line is
        ' skipped, so resizing never stops on one of them.
        On Error Resume Next

        ' スクロールバーの表示を訂正する
        ResizeScrollBar()
        ' ページを中央詰めにする
        ResetPaperPos()

        ' マージンラインの作成
        If VBarTop.Visible Then
            ' The same margin-line rule is used in each scroll handler: when the top bar is
            ' visible, the active body is outlined first, otherwise the active box; when it is
            ' hidden, the lines are hidden.
            If pobjHPT.ActiveBodyIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
            ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
            End If
        Else
            ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
        End If

        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Places the horizontal bar along the bottom and the vertical bar along the right of
    ''' MainPanel, each shortened by the other's thickness when the other is visible.
    ''' </summary>
    Private Sub ResizeScrollBar()
        With WEScroll
            .Left = 0
            .Top = MainPanel.ClientSize.Height - .Height
            If NSScroll.Visible Then
                .Width = MainPanel.ClientSize.Width - NSScroll.Width
            Else
                .Width = MainPanel.ClientSize.Width
            End If
        End With
        With NSScroll
            .Left = MainPanel.ClientSize.Width - .Width
            .Top = 0
            If WEScroll.Visible Then
                .Height = MainPanel.ClientSize.Height - WEScroll.Height
            Else
                .Height = MainPanel.ClientSize.Height
            End If
        End With

        ' MaskPic covers the corner square where the two bars meet; with a 800x600 client and
        ' 17-pixel bars, WEScroll gets Top 583 and Width 783, NSScroll gets Left 783 and Height
        ' 583, and MaskPic sits at (783,583) sized 17x17.
        MaskPic.SetBounds(NSScroll.Left, WEScroll.Top, NSScroll.Width, WEScroll.Height)
    End Sub

    Private Sub WEScroll_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WEScroll.LostFocus
        ' Focus goes back to the control stored in AControl, so a click on a scrollbar does not
        ' keep keyboard focus there.
        If AControl IsNot Nothing Then
            AControl.SetFocus()
        End If
    End Sub


    Private Sub WEScroll_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles WEScroll.Scroll
        If MBFlg = False Then
            ' A value of 0 leaves a 20-pixel margin left of the page, and 100 puts its left edge
            ' at -80; while MBFlg is set, the page is not moved but the margin line is still
            ' redrawn.
            Paper.Left = 20 - WEScroll.Value
        End If
        ' マージンラインの作成
        If VBarTop.Visible Then
            If pobjHPT.ActiveBodyIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
            ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
            End If
        Else
            ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
        End If
    End Sub

    ''' <summary>
    ''' ValueChanged also fires when code sets Value, as the wheel handler does, so the page follows
    ''' those changes too; a user drag runs both this and the Scroll handler.
    ''' </summary>
    Private Sub WEScroll_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WEScroll.ValueChanged
        If MBFlg = False Then
            Paper.Left = 20 - WEScroll.Value
        End If
        ' マージンラインの作成
        If VBarTop.Visible Then
            If pobjHPT.ActiveBodyIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
            ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
            End If
        Else
            ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
        End If
    End Sub

    Private Sub NSScroll_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NSScroll.LostFocus
        If AControl IsNot Nothing Then
            AControl.SetFocus()
        End If
    End Sub


    Private Sub NSScroll_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles NSScroll.Scroll
        If MBFlg = False Then
            ' Same offset rule as the horizontal bar: the page top is 20 pixels below the panel
            ' top at value 0.
            Paper.Top = 20 - NSScroll.Value
        End If

        ' マージンラインの作成
        If VBarTop.Visible Then
            If pobjHPT.ActiveBodyIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
            ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
            End If
        Else
            ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
        End If
    End Sub

    ''' <summary>
    ''' Repeats the Scroll work for value changes made by code or by the user.
    ''' </summary>
    Private Sub NSScroll_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NSScroll.ValueChanged
        If MBFlg = False Then
            Paper.Top = 20 - NSScroll.Value
        End If

        ' マージンラインの作成
        If VBarTop.Visible Then
            If pobjHPT.ActiveBodyIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
            ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
            End If
        Else
            ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
        End If
    End Sub

    Private Sub PrevWin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim poPt As Point, poSz As Size, poPageSize As Size

        Try
            ' mbolLoadFlg stays True until setup ends, on success or in the Catch, so other
            ' handlers can tell the form is still loading.
            pamActionMode = PWAM.OKCLICK
            mbolLoadFlg = True
            pintPaperDPI = pobjMF.GetDPI()
            pobjMF.InfoErrorLog("PW:L(PDPI=" & CStr(pintPaperDPI) & ")")
            SetToolbar()

            Dim ParList As System.Windows.Forms.ToolStripComboBox = CType(ToolBar.Items.Item("TB_PARLIST"), System.Windows.Forms.ToolStripComboBox)
            ParList.SelectionLength = 0
            Dim PageNo As System.Windows.Forms.ToolStripTextBox = CType(ToolBar.Items.Item("TB_PAGENO"), System.Windows.Forms.ToolStripTextBox)

            SetStatusbar()

            pintPreviewHWND = CInt(Me.Handle)
            ' The page starts as a tiny control outside the visible area until ResizePaperSize and
            ' ResetPaperPos give it its real size and place.
            Paper.Width = 10
            Paper.Height = 10
            Paper.Left = -100
            Paper.Top = -100

            ' スクロールバー幅を保存
            mintSBarWidth = NSScroll.Width

            'マージン調整用BOXの設定
            MBar0.BackColor = System.Drawing.Color.Transparent
            MBar0.BorderStyle = System.Windows.Forms.BorderStyle.None
            MBar0.Text = ""
            MBar1.BackColor = System.Drawing.Color.Transparent
            MBar1.BorderStyle = System.Windows.Forms.BorderStyle.None
            MBar1.Text = ""
            MBar2.BackColor = System.Drawing.Color.Transparent
            MBar2.BorderStyle = System.Windows.Forms.BorderStyle.None
            MBar2.Text = ""
            MBar3.BackColor = System.Drawing.Color.Transparent
            MBar3.BorderStyle = System.Windows.Forms.BorderStyle.None
            MBar3.Text = ""
            ' The four margin boxes get resize cursors only when PrintTemplateName is empty; with
            ' a template name they show the default cursor.
            If Len(pobjHM.PrintTemplateName) = 0 Then
                MBar0.Cursor = System.Windows.Forms.Cursors.SizeNS
                MBar1.Cursor = System.Windows.Forms.Cursors.SizeWE
                MBar2.Cursor = System.Windows.Forms.Cursors.SizeWE
                MBar3.Cursor = System.Windows.Forms.Cursors.SizeNS
            Else
                MBar0.Cursor = System.Windows.Forms.Cursors.Default
                MBar1.Cursor = System.Windows.Forms.Cursors.Default
                MBar2.Cursor = System.Windows.Forms.Cursors.Default
                MBar3.Cursor = System.Windows.Forms.Cursors.Default
            End If

            MBar0.Visible = False
            MBar1.Visible = False
            MBar2.Visible = False
            MBar3.Visible = False


            ' タイトルバー表示
            Select Case pintPrevShowMode
                Case PSM.SHOWMODE_PREV
                    Me.Text = "プレビュー"
                Case PSM.SHOWMODE_EDIT
                    Me.Text = "編集 - " & pobjHM.PrintTemplateName
            End Select

            ' No body or box is active on opening, so the margin-line code below has nothing to
            ' outline.
            pobjHPT.ActiveBoxIndex = -1
            pobjHPT.ActiveBodyIndex = -1

            poPageSize = pobjMF.GetScreenSize()
            'ページサイズの縮小（実際に見たままに変更後）
            poSz.Width = CInt(poPageSize.Width * 0.75)
            poSz.Height = CInt(poPageSize.Height * 0.75)
            poPt.X = CInt(((poPageSize.Width - poSz.Width) / 2))
            poPt.Y = CInt(((poPageSize.Height - poSz.Height) / 2))

            pobjMF.SetFormStyle(Me, "Software\Evdeza\Valtebex", MyFunction.SFSSETTYPE.AllSet, poPt, poSz)
            ' サイズ変更に伴うPaperサイズを算出
            ResizePaperSize()
            ' EMFファイル読込用デフォルトプリンタを利用してテンポラリファイルを作成する
            pobjPRINTER.CreatePaper(HPTForm.DeviceSection.PaperWidthMM, _
                                    HPTForm.DeviceSection.PaperHeightMM, _
                                    CInt(Val(ToolBar.Items.Item("TB_PAGENO").Text)))
            ' ステータスバーのページ数を設定
            ChangeStatusPagePanel()

            ' These handlers are attached only after the page exists, so the combo and page-number
            ' changes made during setup do not reach them.
            AddHandler ParList.SelectedIndexChanged, AddressOf ParList_SelectedIndexChanged
            AddHandler ParList.GotFocus, AddressOf ParList_GotFocus
            AddHandler ParList.KeyDown, AddressOf ParList_KeyDown
            AddHandler ParList.KeyPress, AddressOf ParList_KeyPress
            AddHandler PageNo.TextChanged, AddressOf PageNo_Changed
            AddHandler PageNo.Click, AddressOf PageNo_Click
            AddHandler PageNo.GotFocus, AddressOf PageNo_GotFocus
            AddHandler PageNo.KeyPress, AddressOf PageNo_KeyPress

            ' All four margin lines share one set of mouse handlers, which tell the bars apart by
            ' control name.
            AddHandler VBarTop.MouseDown, AddressOf VBar_MouseDown
            AddHandler VBarLeft.MouseDown, AddressOf VBar_MouseDown
            AddHandler VBarRight.MouseDown, AddressOf VBar_MouseDown
            AddHandler VBarBottom.MouseDown, AddressOf VBar_MouseDown
            AddHandler VBarTop.MouseUp, AddressOf VBar_MouseUp
            AddHandler VBarLeft.MouseUp, AddressOf VBar_MouseUp
            AddHandler VBarRight.MouseUp, AddressOf VBar_MouseUp
            AddHandler VBarBottom.MouseUp, AddressOf VBar_MouseUp
            AddHandler VBarTop.MouseMove, AddressOf VBar_MouseMove
            AddHandler VBarLeft.MouseMove, AddressOf VBar_MouseMove
            AddHandler VBarRight.MouseMove, AddressOf VBar_MouseMove
            AddHandler VBarBottom.MouseMove, AddressOf VBar_MouseMove

            Paper.ContextMenuStrip = mPopup


            '上横線
            VBarTop.Height = 1
            VBarTop.Visible = False
            VBarTop.Cursor = System.Windows.Forms.Cursors.SizeNS

            '左縦線
            VBarLeft.Width = 1
            VBarLeft.Visible = False
            VBarLeft.Cursor = System.Windows.Forms.Cursors.SizeWE

            '右縦線
            VBarRight.Width = 1
            VBarRight.Visible = False
            VBarRight.Cursor = System.Windows.Forms.Cursors.SizeWE

            '下横線
            VBarBottom.Height = 1
            VBarBottom.Visible = False
            VBarBottom.Cursor = System.Windows.Forms.Cursors.SizeNS

            ' マージン幅を状態により表示する
            RemoveMarginLine()

            If VBarTop.Visible Then
                If pobjHPT.ActiveBodyIndex <> -1 Then
                    ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
                ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                    ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
                End If
            Else
                ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
            End If

            ' スクロールバーの表示を訂正する
            ResizeScrollBar()
            ' ページを中央詰めにする
            ResetPaperPos()

            ' ロードフラグ解除
            mbolLoadFlg = False
            pobjMF.InfoErrorLog("PrevWin:Load(CHECK16)")
        Catch
            ' A failure during setup is logged with its error number and text, and the load flag
            ' is cleared so the form does not stay in loading mode.
            pobjMF.InfoErrorLog("PrevWin:Load " & CStr(Err.Number) & ":" & Err.Description)
            mbolLoadFlg = False
        Finally
        End Try
    End Sub

    Private Sub PrevWin_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        On Error Resume Next

        ' Each wheel notch reports a Delta of 120 and scrolls by SmallChange, with the sign
        ' flipped: Delta 120 with SmallChange 10 gives j = -10 (up), and Delta -240 gives +20
        ' (down).
        j = -CInt(e.Delta / 120 * NSScroll.SmallChange)

        i = NSScroll.Value + j
        If i < NSScroll.Minimum Then
            ' Scrolling up takes two steps at the top: a notch that would pass the minimum first
            ' clamps to it, and only a notch made while already at the minimum turns to the
            ' previous page.
            If NSScroll.Value = NSScroll.Minimum Then
                '前のページへ
                If CInt(ToolBar.Items.Item("TB_PAGENO").Text) > 1 Then
                    mPrePage_Click(mPrePage, New EventArgs())
                    ' After turning back, the previous page is shown at its bottom, using Maximum
                    ' - LargeChange + 1 when that value lies in range and Maximum otherwise.
                    j = NSScroll.Maximum - NSScroll.LargeChange + 1
                    If (NSScroll.Minimum <= j) And (NSScroll.Maximum >= j) Then
                        NSScroll.Value = NSScroll.Maximum - NSScroll.LargeChange + 1
                    Else
                        NSScroll.Value = NSScroll.Maximum
                    End If
                    mbolWheelAtBottom = False
                End If
            Else
                NSScroll.Value = NSScroll.Minimum
            End If
            Return
        End If

        ' Scrolling past the end takes two steps: the first clamps to the bottom and sets
        ' mbolWheelAtBottom, and the next downward notch with it set opens the next page at its top.
        If i > (NSScroll.Maximum - NSScroll.LargeChange) Then
            If mbolWheelAtBottom = True Then
                '次のページへ
                If CInt(ToolBar.Items.Item("TB_PAGENO").Text) < pintMaxPage Then
                    mNextPage_Click(mNextPage, New EventArgs())
                    NSScroll.Value = NSScroll.Minimum
                    mbolWheelAtBottom = False
                End If
            Else
                ' With Maximum 100 and LargeChange 10, any target above 90 reaches this branch,
                ' and the bar is clamped to 90 and marked as at the bottom.
                If (i + NSScroll.LargeChange) >= NSScroll.Maximum Then
                    j = NSScroll.Maximum - NSScroll.LargeChange
                    If (NSScroll.Minimum <= j) And (NSScroll.Maximum >= j) Then
                        NSScroll.Value = j
                    Else
                        NSScroll.Value = NSScroll.Minimum
                    End If
                    mbolWheelAtBottom = True
                End If
            End If
            Return
        End If

        ' An ordinary notch that stays in range sets the value directly; a value out of range
        ' falls back to Maximum.
        k = (NSScroll.Value + j)
        If (NSScroll.Minimum <= k) And (NSScroll.Maximum >= k) Then
            NSScroll.Value = k
        Else
            NSScroll.Value = NSScroll.Maximum
        End If

        ' Any notch that does not end at the bottom clears the flag, so the next page opens only
        ' on two downward notches in a row at the end.
        mbolWheelAtBottom = False
    End Sub


    ''' <summary>
    ''' Returns True only when the point lies strictly between the inner edges of the four margin
    ''' lines, and points on a line count as outside.
    ''' </summary>
    Private Function CheckPoint(ByVal e As Point) As Boolean
        Dim intW As Integer
        Dim intH As Integer

        Dim intY1 As Integer
        Dim intY2 As Integer
        Dim intX1 As Integer
        Dim intX2 As Integer

        ' For example, with VBarTop at Top 50 and Height 1 and VBarBottom at Top 200, intY1 is 51
        ' and intY2 is 200, so only Y values 52 to 199 pass.
        intY1 = VBarTop.Top + VBarTop.Height
        intX1 = VBarLeft.Left + VBarLeft.Width
        intX2 = VBarRight.Left
        intY2 = VBarBottom.Top

        intW = intX2 - intX1
        intH = intY2 - intY1

        ' Y座標範囲チェック
        If intY1 < e.Y Then
            If (intY1 + intH) > e.Y Then
                ' X座標範囲チェック
                If intX1 < e.X Then
                    If (intX1 + intW) > e.X Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each page menu item builds a click event for its toolbar button and passes it to
    ''' ToolBar_ItemClicked, so menu, toolbar and mouse wheel share one page-turning path.
    ''' </summary>
    Private Sub mNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mNextPage.Click
        Dim objTool As System.Windows.Forms.ToolStripItem
        Dim itemclick As System.Windows.Forms.ToolStripItemClickedEventArgs
        objTool = ToolBar.Items.Item("TB_PAGEUP")
        itemclick = New System.Windows.Forms.ToolStripItemClickedEventArgs(objTool)
        ToolBar_ItemClicked(ToolBar.Items.Item("TB_PAGEUP"), itemclick)
    End Sub

    Private Sub mPrePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mPrePage.Click
        Dim objTool As System.Windows.Forms.ToolStripItem
        Dim itemclick As System.Windows.Forms.ToolStripItemClickedEventArgs
        objTool = ToolBar.Items.Item("TB_PAGEDOWN")
        itemclick = New System.Windows.Forms.ToolStripItemClickedEventArgs(objTool)
        ToolBar_ItemClicked(ToolBar.Items.Item("TB_PAGEDOWN"), itemclick)
    End Sub

    Private Sub mGoTopPage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mGoTopPage.Click
        Dim objTool As System.Windows.Forms.ToolStripItem
        Dim itemclick As System.Windows.Forms.ToolStripItemClickedEventArgs
        objTool = ToolBar.Items.Item("TB_PAGETOP")
        itemclick = New System.Windows.Forms.ToolStripItemClickedEventArgs(objTool)
        ToolBar_ItemClicked(ToolBar.Items.Item("TB_PAGETOP"), itemclick)
    End Sub

    Private Sub mGoEndPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mGoEndPage.Click
        Dim objTool As System.Windows.Forms.ToolStripItem
        Dim itemclick As System.Windows.Forms.ToolStripItemClickedEventArgs
        objTool = ToolBar.Items.Item("TB_PAGEEND")
        itemclick = New System.Windows.Forms.ToolStripItemClickedEventArgs(objTool)
        ToolBar_ItemClicked(ToolBar.Items.Item("TB_PAGEEND"), itemclick)
    End Sub

    Private Sub VBar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim aPoint As Point
        ' MousePosition is in screen coordinates, while the bar positions are relative to their
        ' parent, so the stored values mix the two.
        aPoint = MousePosition

        If TypeOf sender Is System.Windows.Forms.Label Then
            Dim alabelVal As System.Windows.Forms.Label = DirectCast(sender, System.Windows.Forms.Label)
            ' Only the four named margin lines start a drag; any other label, or a sender that is
            ' not a Label, leaves mbolMDFlg unchanged.
            Select Case alabelVal.Name
                Case "VBarTop"
                    mintMPX = aPoint.X
                    ' Horizontal lines store the gap between the cursor's screen Y and the line's
                    ' Top, and vertical lines store the gap in X, so the line keeps its distance
                    ' from the cursor while it moves.
                    mintMPY = aPoint.Y - VBarTop.Top
                    mbolMDFlg = True
                Case "VBarLeft"
                    mintMPX = aPoint.X - VBarLeft.Left
                    mintMPY = aPoint.Y
                    mbolMDFlg = True
                Case "VBarRight"
                    mintMPX = aPoint.X - VBarRight.Left
                    mintMPY = aPoint.Y
                    mbolMDFlg = True
                Case "VBarBottom"
                    mintMPX = aPoint.X
                    mintMPY = aPoint.Y - VBarBottom.Top
                    mbolMDFlg = True
            End Select
        End If
    End Sub

End Class
