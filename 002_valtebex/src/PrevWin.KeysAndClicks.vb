' Handles keyboard and mouse input for the print preview form, in both its preview mode and its
' edit mode. KeyDown sets pbolPWKeyDownFlg, and KeyUp acts only while that flag is set, so a
' key-up is ignored unless a key-down in this form came before it. Escape and Tab clear the flag,
' so they have no key-up action. In edit mode, Tab and Shift+Tab move the selection through the
' attached body sections and the boxes, then scroll the selection into view. Other keys scroll the
' page or turn it, and configurable shortcuts act through the same handlers as the toolbar
' buttons. Mouse presses on Paper pick the selection and the context menu, while double-clicks
' open the property dialog for the current selection.
Partial Public Class PrevWin
	Inherits System.Windows.Forms.Form

	'プリントプレビュー表示ロードされたフラグ
	'マウス位置、サイズ取得

	'･････＜PreviewEvents＞････････････
	Private Sub PrevWin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		On Error GoTo ErrorHandle

		' Set on every key-down so PrevWin_KeyUp knows this form saw the press. Escape and Tab
		' clear it again, so they never trigger a key-up action.
		pbolPWKeyDownFlg = True

		Select Case e.KeyCode
			Case System.Windows.Forms.Keys.Escape
				pbolPWKeyDownFlg = False
				' With the selection bars showing, Escape only clears the selection and the
				' toolbar. With no selection, Escape closes the form.
				If VBarTop.Visible = True Then
					If pobjHPT.ActiveBodyIndex <> -1 Then
						ShowBoxLine(-1, SBLSM.Hide, True)
					Else
						ShowBoxLine(-1, SBLSM.Hide, False)
					End If
					'ツールバー設定
					With ToolBar
						.Items("TB_DOC").Enabled = True
						.Items("TB_GOMI").Enabled = False
						.Items("TB_PROP").Enabled = False
					End With
				Else
					Me.Close()
				End If
				e.Handled = True
				Exit Sub

			Case System.Windows.Forms.Keys.Tab
				pbolPWKeyDownFlg = False
				' Tab does nothing outside edit mode, but the key is still marked handled below,
				' so it never moves focus.
				If pintPrevShowMode = PSM.SHOWMODE_EDIT Then
					If e.Shift = False Then
						If VBarTop.Visible = True Then
							If pobjHPT.ActiveBoxIndex <> -1 Then
								' The next box exists only if its Cx is non-zero. After the last
								' box, the selection wraps back to body section 1, which closes
								' the cycle bodies → boxes → body 1.
								If HPTForm.BoxSection(pobjHPT.ActiveBoxIndex + 1).Cx <> 0 Then
									pobjHPT.ActiveBoxIndex = CShort(pobjHPT.ActiveBoxIndex + 1)
									ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
									e.Handled = True
								Else
									pobjHPT.ActiveBodyIndex = 1
									pobjHPT.ActiveBoxIndex = -1
									ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
									e.Handled = True
								End If
							ElseIf pobjHPT.ActiveBodyIndex <> -1 Then
								' Body sections are in use while AttachFlg is set. From the last
								' attached body, Tab goes to box 1, or wraps to body 1 when there
								' are no boxes.
								If HPTForm.BodySection(pobjHPT.ActiveBodyIndex + 1).AttachFlg = True Then
									pobjHPT.ActiveBodyIndex = pobjHPT.ActiveBodyIndex + 1
									ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
									e.Handled = True
								Else
									If HPTForm.BoxSection(1).Cx <> 0 Then
										pobjHPT.ActiveBodyIndex = -1
										pobjHPT.ActiveBoxIndex = 1
										ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
										e.Handled = True
									Else
										' Stays put if body 1 is already the only stop, which
										' avoids redrawing the same selection.
										If pobjHPT.ActiveBodyIndex <> 1 Then
											pobjHPT.ActiveBodyIndex = 1
											pobjHPT.ActiveBoxIndex = -1
											ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
											e.Handled = True
										End If
									End If
								End If
							End If
						Else
							pobjHPT.ActiveBodyIndex = 1
							pobjHPT.ActiveBoxIndex = -1
							ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
							e.Handled = True
						End If
					Else
						If VBarTop.Visible = True Then
							If pobjHPT.ActiveBoxIndex <> -1 Then
								If pobjHPT.ActiveBoxIndex <> 1 Then
									pobjHPT.ActiveBoxIndex = CShort(pobjHPT.ActiveBoxIndex - 1)
									ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
									e.Handled = True
								Else
									' Shift+Tab from box 1 goes to the last attached body. The
									' loop stops at the first unattached section, so that index
									' minus one is the last attached one. For example, if bodies
									' 1–3 are attached, the loop stops at 4 and selects 3. If all
									' 40 are attached, wctr ends at 41, which gives 40.
									Dim wctr As Integer
									For wctr = 1 To 40
										If HPTForm.BodySection(wctr).AttachFlg = False Then
											Exit For
										End If
									Next wctr
									pobjHPT.ActiveBodyIndex = wctr - 1
									pobjHPT.ActiveBoxIndex = -1
									ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
									e.Handled = True
								End If
							ElseIf pobjHPT.ActiveBodyIndex <> -1 Then
								If pobjHPT.ActiveBodyIndex <> 1 Then
									pobjHPT.ActiveBodyIndex = pobjHPT.ActiveBodyIndex - 1
									pobjHPT.ActiveBoxIndex = -1
									ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
									e.Handled = True
								Else
									Dim wctr As Integer
									' Finds the first unused box, so wctr - 1 is the last box.
									' wctr = 1 means there are no boxes, and Shift+Tab from body 1
									' then wraps to the last body instead.
									For wctr = 1 To 100
										If HPTForm.BoxSection(wctr).Cx = 0 Then
											Exit For
										End If
									Next wctr
									If wctr = 1 Then
										For wctr = 1 To 40
											If HPTForm.BodySection(wctr).AttachFlg = False Then
												Exit For
											End If
										Next wctr
										pobjHPT.ActiveBodyIndex = wctr - 1
										pobjHPT.ActiveBoxIndex = -1
										ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
										e.Handled = True
									Else
										pobjHPT.ActiveBoxIndex = CShort(wctr - 1)
										pobjHPT.ActiveBodyIndex = -1
										ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
										e.Handled = True
									End If
								End If
							End If
						Else
							Dim wctr As Integer
							' With nothing selected, Shift+Tab picks the highest-numbered box with
							' a non-zero Cx, scanning down to index 0.
							For wctr = 100 To 0 Step -1
								If HPTForm.BoxSection(wctr).Cx <> 0 Then
									pobjHPT.ActiveBoxIndex = CShort(wctr)
									pobjHPT.ActiveBodyIndex = -1
									ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
									e.Handled = True
									Exit For
								End If
							Next wctr
						End If
					End If
					' Scrolls the new selection into view. VBarTop.Top + Paper.Top is the
					' selection's top in panel coordinates, and the visible height excludes the
					' horizontal scrollbar.
					If VBarTop.Visible = True Then
						Dim wNewTop As Integer = 0
						Dim wNewValue As Integer = 0
						'縦スクロールバーの設定
						If VBarLeft.Height > MainPanel.ClientRectangle.Height - WEScroll.Height Then
							If VBarTop.Top + Paper.Top < 0 Then
								wNewTop = VBarTop.Top + (Paper.Top - 20)
							Else
								wNewTop = 0
							End If
							wNewValue = NSScroll.Value + wNewTop
							If NSScroll.Minimum > wNewValue Then
								NSScroll.Value = NSScroll.Minimum
							ElseIf NSScroll.Maximum < wNewValue Then
								NSScroll.Value = NSScroll.Maximum
							Else
								NSScroll.Value = wNewValue
							End If
						Else
							If VBarTop.Top + Paper.Top < 0 Then
								wNewTop = VBarTop.Top + (Paper.Top - 20)
							Else
								' A selection that fits but whose bottom is below the view is
								' scrolled down just enough to leave 20 px below its bottom edge.
								If VBarLeft.Top + VBarLeft.Height + Paper.Top > MainPanel.ClientRectangle.Height - WEScroll.Height Then
									wNewTop = VBarLeft.Top + VBarLeft.Height + Paper.Top - (MainPanel.ClientRectangle.Height - WEScroll.Height) + 20
								Else
									wNewTop = 0
								End If
							End If
							wNewValue = NSScroll.Value + wNewTop
							If NSScroll.Minimum > wNewValue Then
								NSScroll.Value = NSScroll.Minimum
							ElseIf NSScroll.Maximum < wNewValue Then
								NSScroll.Value = NSScroll.Maximum
							Else
								NSScroll.Value = wNewValue
							End If
						End If
						'横スクロールバーの設定
						If VBarTop.Width > MainPanel.ClientRectangle.Width - NSScroll.Width Then
							If VBarLeft.Left + Paper.Left < 0 Then
								wNewTop = VBarLeft.Left + (Paper.Left - 20)
							Else
								wNewTop = 0
							End If
							wNewValue = WEScroll.Value + wNewTop
							If WEScroll.Minimum > wNewValue Then
								WEScroll.Value = WEScroll.Minimum
							ElseIf WEScroll.Maximum < wNewValue Then
								WEScroll.Value = WEScroll.Maximum
							Else
								WEScroll.Value = wNewValue
							End If
						Else
							If VBarLeft.Left + Paper.Left < 0 Then
								wNewTop = VBarLeft.Left + (Paper.Left - 20)
							Else
								If VBarTop.Left + VBarTop.Width + Paper.Left > MainPanel.ClientRectangle.Width - NSScroll.Width Then
									wNewTop = VBarTop.Left + VBarTop.Width + Paper.Left - (MainPanel.ClientRectangle.Width - NSScroll.Width) + 20
								Else
									wNewTop = 0
								End If
							End If
							wNewValue = WEScroll.Value + wNewTop
							If WEScroll.Minimum > wNewValue Then
								WEScroll.Value = WEScroll.Minimum
							ElseIf WEScroll.Maximum < wNewValue Then
								WEScroll.Value = WEScroll.Maximum
							Else
								WEScroll.Value = wNewValue
							End If
						End If

						'ツールバー設定
						If pobjHPT.ActiveBoxIndex <> -1 Then
							With ToolBar
								.Items("TB_GOMI").Enabled = True
								.Items("TB_PROP").Enabled = True
							End With
						ElseIf pobjHPT.ActiveBodyIndex <> -1 Then
							With ToolBar
								' Body section 1 can never be deleted, so the delete button
								' (TB_GOMI) stays disabled for it. The property button is enabled
								' for any selection.
								If pobjHPT.ActiveBodyIndex = 1 Then
									.Items("TB_GOMI").Enabled = False
								Else
									.Items("TB_GOMI").Enabled = True
								End If
								.Items("TB_PROP").Enabled = True
							End With
						End If
					Else
						'ツールバー設定
						If pobjHPT.ActiveBoxIndex = 0 Then
							With ToolBar
								.Items("TB_GOMI").Enabled = False
								.Items("TB_PROP").Enabled = True
							End With
						Else
							'ツールバー設定
							With ToolBar
								.Items("TB_DOC").Enabled = True
								.Items("TB_GOMI").Enabled = False
								.Items("TB_PROP").Enabled = False
							End With
						End If
					End If
				End If
				e.Handled = True
				Exit Sub
				'上ページ移動
			Case System.Windows.Forms.Keys.Up
				' At the top of the page, or within one SmallChange of it, Up turns to the
				' previous page (only past page 1). It then lands at the bottom, Maximum -
				' LargeChange + 1, which is the highest value a WinForms scrollbar reaches by user
				' scrolling.
				If NSScroll.Value = NSScroll.Minimum Or NSScroll.Value - NSScroll.SmallChange < NSScroll.Minimum Then
					If CInt(ToolBar.Items("TB_PAGENO").Text) > 1 Then
						mPrePage_Click(mPrePage, New System.EventArgs())
						NSScroll.Value = NSScroll.Maximum - NSScroll.LargeChange + 1
					End If
				Else
					' Logs the scroll value before the step, after the step, after clamping, and
					' after assignment.
					pobjMF.InfoErrorLog("PW:KD(UP):" & CStr(NSScroll.Value))
					Dim wNewValue As Integer = NSScroll.Value - NSScroll.SmallChange
					pobjMF.InfoErrorLog("PW:KD(UP):" & CStr(wNewValue))
					If wNewValue < NSScroll.Minimum Then
						wNewValue = NSScroll.Minimum
					End If
					pobjMF.InfoErrorLog("PW:KD(UP):" & CStr(wNewValue))
					NSScroll.Value = wNewValue
					pobjMF.InfoErrorLog("PW:KD(UP):" & CStr(NSScroll.Value))
				End If
				Exit Sub
				'下ページ移動
			Case System.Windows.Forms.Keys.Down
				' Mirror of Up: near the reachable bottom it turns to the next page (while below
				' pintMaxPage) and starts at its top. Otherwise it steps by SmallChange, clamped
				' to the reachable bottom.
				If NSScroll.Value = NSScroll.Maximum - NSScroll.LargeChange + 1 Or NSScroll.Value + NSScroll.SmallChange > NSScroll.Maximum - NSScroll.LargeChange + 1 Then
					If CInt(ToolBar.Items("TB_PAGENO").Text) < pintMaxPage Then
						mNextPage_Click(mNextPage, New System.EventArgs())
						NSScroll.Value = NSScroll.Minimum
					End If
				Else
					pobjMF.InfoErrorLog("PW:KD(DOWN):" & CStr(NSScroll.Value))
					Dim wNewValue As Integer = NSScroll.Value + NSScroll.SmallChange
					pobjMF.InfoErrorLog("PW:KD(DOWN):" & CStr(wNewValue))
					If wNewValue > NSScroll.Maximum - NSScroll.LargeChange + 1 Then
						wNewValue = NSScroll.Maximum - NSScroll.LargeChange + 1
					End If
					pobjMF.InfoErrorLog("PW:KD(DOWN):" & CStr(wNewValue))
					NSScroll.Value = wNewValue
					pobjMF.InfoErrorLog("PW:KD(DOWN):" & CStr(NSScroll.Value))
				End If
				Exit Sub
			Case System.Windows.Forms.Keys.Right
				' Horizontal arrows only scroll within the page and never turn it. Their range is
				' Minimum to Maximum - LargeChange + 1.
				Dim wNewValue As Integer = WEScroll.Value + WEScroll.SmallChange
				If wNewValue > WEScroll.Maximum - WEScroll.LargeChange + 1 Then
					wNewValue = WEScroll.Maximum - WEScroll.LargeChange + 1
				End If
				WEScroll.Value = wNewValue
				Exit Sub
				'前項移動(左)
			Case System.Windows.Forms.Keys.Left
				Dim wNewValue As Integer = WEScroll.Value - WEScroll.SmallChange
				If wNewValue < WEScroll.Minimum Then
					wNewValue = WEScroll.Minimum
				End If
				WEScroll.Value = wNewValue
				Exit Sub
				'上ページ移動(LargeChange分移動する）
			Case System.Windows.Forms.Keys.PageUp
				' The page-turn test uses SmallChange even though the step is LargeChange. So a
				' press that lands between them clamps to the edge first, and the next press turns
				' the page.
				If NSScroll.Value = NSScroll.Minimum Or NSScroll.Value - NSScroll.SmallChange < NSScroll.Minimum Then
					If CInt(ToolBar.Items("TB_PAGENO").Text) > 1 Then
						mPrePage_Click(mPrePage, New System.EventArgs())
						NSScroll.Value = NSScroll.Maximum - NSScroll.LargeChange + 1
					End If
				Else
					Dim wNewValue As Integer = NSScroll.Value - NSScroll.LargeChange
					If wNewValue < NSScroll.Minimum Then
						wNewValue = NSScroll.Minimum
					End If
					NSScroll.Value = wNewValue
				End If
				Exit Sub
				'下ページ移動(LargeChange分移動する）
			Case System.Windows.Forms.Keys.PageDown
				If NSScroll.Value = NSScroll.Maximum - NSScroll.LargeChange + 1 Or NSScroll.Value + NSScroll.SmallChange > NSScroll.Maximum - NSScroll.LargeChange + 1 Then
					If CInt(ToolBar.Items("TB_PAGENO").Text) < pintMaxPage Then
						mNextPage_Click(mNextPage, New System.EventArgs())
						NSScroll.Value = NSScroll.Minimum
					End If
				Else
					Dim wNewValue As Integer = NSScroll.Value + NSScroll.LargeChange
					If wNewValue > NSScroll.Maximum - NSScroll.LargeChange + 1 Then
						wNewValue = NSScroll.Maximum - NSScroll.LargeChange + 1
					End If
					NSScroll.Value = wNewValue
				End If
				Exit Sub
				'先頭へ
			Case System.Windows.Forms.Keys.Home
				' Home and End jump within the current page only, without changing pages.
				NSScroll.Value = NSScroll.Minimum
				Exit Sub
				'終端へ
			Case System.Windows.Forms.Keys.End
				NSScroll.Value = NSScroll.Maximum - NSScroll.LargeChange + 1
				Exit Sub
		End Select
		Exit Sub

ErrorHandle:    '////////////////////////////////////////
8:
		' Every error in the handler ends here and is only logged; the key is not reported as
		' handled.
		pobjMF.InfoErrorLog("PW:PKD(" & Err.Number & ":" & Err.Description & ")")
	End Sub

	Private Sub PrevWin_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
		Dim wStrMsg As String
		' Built before On Error so that the handler below can still log which key and modifiers
		' were involved.
		wStrMsg = "PW:F_KU(" & CStr(e.KeyCode) & ", " & CStr(e.Control) & ":" & CStr(e.Shift) & ":" & CStr(e.Alt) & ")"
		On Error GoTo ErrorHandle

		' A key-up with no matching key-down here (or after Escape or Tab) is swallowed and
		' triggers nothing.
		If pbolPWKeyDownFlg = False Then
			e.Handled = True
			Exit Sub
		Else
			pbolPWKeyDownFlg = False
		End If

		' The configured keys in pconfKey are compared in case order, so if two settings share a
		' key code, only the first matching case runs. Each shortcut also requires its modifier
		' mask from MakeMaskKeyCode to match exactly.
		Select Case e.KeyCode
			Case pconfKey.Print
				If pintPrevShowMode <> PSM.SHOWMODE_PREV Then
				ElseIf pconfKey.PrintMask = MakeMaskKeyCode(e) Then
					e.Handled = True
					' The chosen action is left in pamActionMode before closing.
					pamActionMode = PWAM.PRINTCLICK
					Me.Close()
				End If
			Case pconfKey.PrePrint
				If pintPrevShowMode <> PSM.SHOWMODE_PREV Then
				ElseIf pconfKey.PrePrintMask = MakeMaskKeyCode(e) Then
					e.Handled = True
					pamActionMode = PWAM.PREVPRINTCLICK
					Me.Close()
				End If
			Case pconfKey.Undo
				If pintPrevShowMode <> PSM.SHOWMODE_EDIT Then
				ElseIf pconfKey.UndoMask = MakeMaskKeyCode(e) Then
					e.Handled = True
					' Undo, Redo, mode change, setup and help all run through ToolBar_ItemClicked
					' with a synthetic click, so keyboard and toolbar share one code path.
					Dim TBICE3 As New System.Windows.Forms.ToolStripItemClickedEventArgs(ToolBar.Items("TB_UNDO"))
					ToolBar_ItemClicked(ToolBar.Items("TB_UNDO"), TBICE3)
				End If
			Case pconfKey.Redo
				If pintPrevShowMode <> PSM.SHOWMODE_EDIT Then
				ElseIf pconfKey.RedoMask = MakeMaskKeyCode(e) Then
					e.Handled = True
					Dim TBICE3 As New System.Windows.Forms.ToolStripItemClickedEventArgs(ToolBar.Items("TB_REDO"))
					ToolBar_ItemClicked(ToolBar.Items("TB_REDO"), TBICE3)
				End If
			Case pconfKey.ChangeMode
				If pconfKey.ChangeModeMask = MakeMaskKeyCode(e) Then
					e.Handled = True
					Select Case pintPrevShowMode
						Case PSM.SHOWMODE_EDIT
							Dim TBICE3 As New System.Windows.Forms.ToolStripItemClickedEventArgs(ToolBar.Items("TB_PREVMODE"))
							ToolBar_ItemClicked(ToolBar.Items("TB_PREVMODE"), TBICE3)
						Case PSM.SHOWMODE_PREV
							Dim TBICE3 As New System.Windows.Forms.ToolStripItemClickedEventArgs(ToolBar.Items("TB_EDITMODE"))
							ToolBar_ItemClicked(ToolBar.Items("TB_EDITMODE"), TBICE3)
					End Select
				End If
			Case System.Windows.Forms.Keys.S	'Save Config Dialog
				' Only Control is checked, so Ctrl+S also fires when Shift or Alt is held.
				If e.Control = True Then
					e.Handled = True
					Dim TBICE3 As New System.Windows.Forms.ToolStripItemClickedEventArgs(ToolBar.Items("TB_SETUP"))
					ToolBar_ItemClicked(ToolBar.Items("TB_SETUP"), TBICE3)
				End If
				Exit Select
			Case System.Windows.Forms.Keys.F1
				' Mask 0 means F1 with no modifier keys at all.
				If 0 = MakeMaskKeyCode(e) Then
					e.Handled = True
					Dim TBICE3 As New System.Windows.Forms.ToolStripItemClickedEventArgs(ToolBar.Items("TB_HELP"))
					ToolBar_ItemClicked(ToolBar.Items("TB_HELP"), TBICE3)
				End If
			Case System.Windows.Forms.Keys.Delete	'Body and Box Delete
				If VBarTop.Visible = True Then
					If pobjHPT.ActiveBodyIndex <> -1 Then
						' The message says this body box cannot be deleted: body 1 is permanent,
						' matching the disabled delete button.
						If pobjHPT.ActiveBodyIndex = 1 Then
							MsgBox("この本文BOXは削除する事は出来ません。", MsgBoxStyle.Exclamation, My.Application.Info.Title)
						Else
							' Returns right after deleting, which skips the toolbar and
							' selection-line refresh at the end of this handler.
							mBoxDelete_Click(mBoxDelete, New System.EventArgs())
							e.Handled = False
							Exit Sub
						End If
					ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
						mBoxDelete_Click(mBoxDelete, New System.EventArgs())
						e.Handled = False
						Exit Sub
					End If
				End If
				Exit Select
			Case Keys.Enter
				If e.Alt = True Then
					e.Handled = True
					If VBarTop.Visible = True Then
						If pobjHPT.ActiveBodyIndex <> -1 Then
							If pobjHPT.ActiveBodyIndex = 1 Then
								' Each Alt+Enter creates a new property dialog and shows it
								' modally. Body 1, other bodies and boxes each get their own
								' dialog type.
								pfrmBodyProWin = Nothing
								pfrmBodyProWin = New BodyProWin
								pfrmBodyProWin.ShowDialog()
							Else
								pfrmSubBodyProWin = Nothing
								pfrmSubBodyProWin = New SubBodyProWin
								pfrmSubBodyProWin.ShowDialog()
							End If
						ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
							pfrmBoxProWin = Nothing
							pfrmBoxProWin = New BoxProWin
							pfrmBoxProWin.ShowDialog()
						End If
					Else
					End If
				End If
		End Select
		' In edit mode, every key-up that reaches here resyncs the toolbar and redraws the
		' selection lines from the current active index.
		If pintPrevShowMode = PSM.SHOWMODE_EDIT Then
			With ToolBar
				If VBarTop.Visible = True Then
					If pobjHPT.ActiveBodyIndex <> -1 Then
						If pobjHPT.ActiveBodyIndex = 1 Then
							.Items("TB_GOMI").Enabled = False
							.Items("TB_PROP").Enabled = True
							ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
						Else
							.Items("TB_GOMI").Enabled = True
							.Items("TB_PROP").Enabled = True
							ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
						End If
					ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
						.Items("TB_GOMI").Enabled = True
						.Items("TB_PROP").Enabled = True
						ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
					End If
				Else
					.Items("TB_DOC").Enabled = True
					.Items("TB_GOMI").Enabled = False
					.Items("TB_PROP").Enabled = False
					ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
				End If
			End With
		End If
Exit Sub
ErrorHandle:
	pobjMF.InfoErrorLog(wStrMsg & " " & Err.Number & ":" & Err.Description)
End Sub


	'･････＜PictureBoxEvents＞･･････････
	Private Sub Paper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Paper.Click
		MainPanel.Focus()
	End Sub


	Private Sub Paper_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Paper.DoubleClick
		'ダブルクリックのｳｲﾝﾄﾞｳｵｰﾌﾟﾝ
		If VBarTop.Visible = True Then
			If pobjHPT.ActiveBodyIndex <> -1 Then
				MBFlg = 0
				If pobjHPT.ActiveBodyIndex = 1 Then
					pfrmBodyProWin = Nothing
					pfrmBodyProWin = New BodyProWin
					pfrmBodyProWin.ShowDialog()
				Else
					pfrmSubBodyProWin = Nothing
					pfrmSubBodyProWin = New SubBodyProWin
					pfrmSubBodyProWin.ShowDialog()
				End If
			ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
				MBFlg = 0
				pfrmBoxProWin = Nothing
				pfrmBoxProWin = New BoxProWin
				pfrmBoxProWin.ShowDialog()
			End If
		End If
	End Sub

	Private Sub Paper_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Paper.MouseDown
		Dim wIndex As Integer, wBodyFlg As Boolean

		' The press position is stored in form fields (CPointX, CPointY) as well as being used for
		' the hit test here.
		CPointX = e.X
		CPointY = e.Y

		Dim spOrgPnt As System.Drawing.Point

		spOrgPnt.X = e.X : spOrgPnt.Y = e.Y
		Select Case pintPrevShowMode
			Case PSM.SHOWMODE_EDIT
				' Reset before the hit test. The code then reads wBodyFlg after CheckBoxPoint to
				' tell a body section hit from a box hit.
				wBodyFlg = False
				wIndex = pobjHPT.CheckBoxPoint(CPointX, CPointY, True, wBodyFlg)
				Select Case e.Button
					Case System.Windows.Forms.MouseButtons.Left
						' With no current selection, a left press only hides the lines. The first
						' press after load is swallowed once through mbolLoadFlg.
						If pobjHPT.ActiveBodyIndex = -1 And pobjHPT.ActiveBoxIndex = -1 Then
							If mbolLoadFlg = True Then
								mbolLoadFlg = False
								Exit Sub
							End If
							ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, wBodyFlg)
						Else
							' An index of -1 means the press missed every body and box, so the
							' selection is cleared and the press flag reset.
							If wIndex = -1 Then
								pobjHPT.ActiveBodyIndex = -1
								pobjHPT.ActiveBoxIndex = -1
								mbolMDFlg = 0
							Else
								If wBodyFlg = True Then
									pobjHPT.ActiveBodyIndex = wIndex
									pobjHPT.ActiveBoxIndex = -1
									ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, wBodyFlg)
								Else
									pobjHPT.ActiveBodyIndex = -1
									pobjHPT.ActiveBoxIndex = CShort(wIndex)
									ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, wBodyFlg)
								End If
								' Marks a press on a selected item and records the pointer's
								' offset from the selection's left and top edges. For example, a
								' press at X = 250 with VBarLeft.Left = 200 gives mintMPX = 50.
								mbolMDFlg = True
								Paper.Cursor = System.Windows.Forms.Cursors.SizeAll
								mintMPX = CPointX - VBarLeft.Left
								mintMPY = CPointY - VBarTop.Top
							End If
						End If
					Case System.Windows.Forms.MouseButtons.Right
						If VBarTop.Visible = True Then
							If wIndex <> -1 Then
								' The menu is assigned on press so the menu that opens for this
								' right-click matches the spot. The box menu appears only on a hit
								' that CheckPoint also accepts, and the general popup appears
								' otherwise.
								If CheckPoint(spOrgPnt) = True Then
									Paper.ContextMenuStrip = mBox
								Else
									Paper.ContextMenuStrip = mPopup
								End If
							Else
								Paper.ContextMenuStrip = mPopup
							End If
						Else
							Paper.ContextMenuStrip = mPopup
						End If
				End Select
			Case PSM.SHOWMODE_PREV
				Select Case e.Button
					Case System.Windows.Forms.MouseButtons.Left
						Paper.Cursor = System.Windows.Forms.Cursors.Hand
						' In preview mode, a left press shows the hand cursor and sets MBFlg to 1.
						' Paper_DoubleClick resets MBFlg to 0 before opening a dialog.
						MBFlg = 1
				End Select
		End Select
	End Sub

End Class
