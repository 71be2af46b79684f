' Mouse and paint handling for the preview paper surface. Paint reloads the page image from the
' printer object's temp file. MouseUp, MouseMove and their shared flags act by mode: MBFlg marks a
' drag that pans the paper and mbolMDFlg marks a drag of the four VBar controls that outline the
' selected body or box. MouseMove moves the paper or the outline while a flag is set, and
' otherwise only picks the hover cursor. MouseUp ends the pan by syncing the scrollbars, or in
' edit mode writes the outline's position in millimetres back into HPTForm and sets up the menu
' and toolbar items for the selection.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class PrevWin
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------

    '--------------------------------------------------------------------------------

    Private Sub Paper_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Paper.Paint
        ' Any failure, such as a failed load, is only logged, so painting never raises out of this
        ' handler.
        On Error GoTo ErrorHandle

        ' The page is loaded from the temp file on every paint, so the surface always shows what
        ' that file holds.
        pobjPRINTER.LoadPaper(Paper, pobjPRINTER.TempFileName, True)

        Exit Sub

ErrorHandle:
        ' The log tag PW:PP marks this handler, followed by the error number and text.
        pobjMF.InfoErrorLog("PW:PP(ERR=" & Err.Number & ":" & Err.Description & ")")
        Exit Sub
    End Sub

    Private Sub Paper_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Paper.MouseUp
        Dim SetPrn As Boolean

        Dim ValX, ValY As Single

        Dim intShownPage As Integer

        Dim intBoxIndex As Integer
        Dim intBodyIndex As Integer

        ' The coordinates are copied before error handling starts, so the later hit-test gets them
        ' even if the select below fails partway.
        ValX = e.X
        ValY = e.Y

        On Error GoTo ErrorHandle

        Select Case pintPrevShowMode

            Case PSM.SHOWMODE_PREV

                Select Case e.Button

                    Case System.Windows.Forms.MouseButtons.Right
                        ' The add-box popup items are for edit mode only, so a right click in
                        ' preview mode hides them before the menu opens.
                        mPopupBar1.Visible = False
                        mBoxAdd.Visible = False

                        '表示中ページのインデックスを取得
                        intShownPage = CInt(ToolBar.Items("TB_PAGENO").Text)

                        ' The shown page comes from the toolbar text, and a non-numeric value
                        ' makes CInt fail into ErrorHandle with the menu items left as they were.
                        ' For example, with pages 1 to 5 and page 1 shown, previous and top are
                        ' disabled and next and end stay enabled.
                        If pintMinPage = intShownPage Then
                            mPrePage.Enabled = False
                            mGoTopPage.Enabled = False
                        Else
                            mPrePage.Enabled = True
                            mGoTopPage.Enabled = True
                        End If

                        If pintMaxPage = intShownPage Then
                            mNextPage.Enabled = False
                            mGoEndPage.Enabled = False
                        Else
                            mNextPage.Enabled = True
                            mGoEndPage.Enabled = True
                        End If

                        ' With a single page, or a min at or above the max, all four navigation
                        ' items are disabled whatever the shown page text says.
                        If pintMinPage >= pintMaxPage Then
                            mNextPage.Enabled = False
                            mPrePage.Enabled = False
                            mGoTopPage.Enabled = False
                            mGoEndPage.Enabled = False
                        End If

                    Case System.Windows.Forms.MouseButtons.Left

                        ' The paper rests 20 pixels in from the panel, and MouseMove never lets
                        ' Left exceed 20, so 20 minus Paper.Left is the panned distance. For
                        ' example, Paper.Left of -180 gives wx = 200.
                        If MBFlg Then
                            Dim wx, wy As Integer
                            wx = 20 - Paper.Left
                            wy = 20 - Paper.Top

                            ' A negative distance would mean the paper lies right of its resting
                            ' margin, and then the scrollbar is left as it is.
                            If wx >= 0 Then
                                ' Maximum - LargeChange + 1 is the highest value a WinForms
                                ' scrollbar reaches by user scrolling. With Maximum 500 and
                                ' LargeChange 100 that is 401, so a wx of 200 is used as is.
                                If wx > (WEScroll.Maximum - WEScroll.LargeChange + 1) Then
                                    WEScroll.Value = WEScroll.Maximum - WEScroll.LargeChange + 1
                                Else
                                    WEScroll.Value = wx
                                End If
                            End If
                            If wy >= 0 Then
                                If wy > (NSScroll.Maximum - NSScroll.LargeChange + 1) Then
                                    NSScroll.Value = NSScroll.Maximum - NSScroll.LargeChange + 1
                                Else
                                    NSScroll.Value = wy
                                End If
                            End If

                            ' Clearing MBFlg ends the pan, so MouseMove goes back to hover
                            ' handling.
                            Paper.Cursor = System.Windows.Forms.Cursors.Default
                            MBFlg = False
                        Else
                            'ｸﾘｯｸによるBOXの選択処理
                            'BODY以外のｸﾘｯｸ処理(BOX上であればFalse)(1999.2.27)
                            pobjHPT.CheckBoxPoint(ValX, ValY, False, False)

                        End If
                End Select

            ' In edit mode, VBarTop being visible means the selection outline is on screen.
            Case PSM.SHOWMODE_EDIT

                Select Case e.Button

                    Case System.Windows.Forms.MouseButtons.Right

                        If VBarTop.Visible = True Then
                            If pobjHPT.ActiveBodyIndex <> -1 Then
                                ' Body index 1 is the page header, so it can be neither deleted
                                ' nor reordered. Other bodies can be deleted but not moved front
                                ' or rear, while boxes allow all three.
                                If pobjHPT.ActiveBodyIndex = 1 Then
                                    mBoxDelete.Enabled = False
                                    mMoveFront.Enabled = False
                                    mMoveRear.Enabled = False
                                    ToolBar.Items("TB_GOMI").Enabled = False

                                Else
                                    mBoxDelete.Enabled = True
                                    mMoveFront.Enabled = False
                                    mMoveRear.Enabled = False
                                    ToolBar.Items("TB_GOMI").Enabled = True

                                End If

                            ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                                mBoxDelete.Enabled = True
                                mMoveFront.Enabled = True
                                mMoveRear.Enabled = True
                                ToolBar.Items("TB_GOMI").Enabled = True

                            End If
                        Else
                            ' With no outline shown, the add-box items are offered along with the
                            ' same page navigation rules as preview mode.
                            mPopupBar1.Visible = True
                            mBoxAdd.Visible = True

                            '表示中ページのインデックスを取得
                            intShownPage = CInt(ToolBar.Items("TB_PAGENO").Text)

                            If pintMinPage = intShownPage Then
                                mPrePage.Enabled = False
                                mGoTopPage.Enabled = False
                            Else
                                mPrePage.Enabled = True
                                mGoTopPage.Enabled = True
                            End If

                            If pintMaxPage = intShownPage Then
                                mNextPage.Enabled = False
                                mGoEndPage.Enabled = False
                            Else
                                mNextPage.Enabled = True
                                mGoEndPage.Enabled = True
                            End If

                            If pintMinPage >= pintMaxPage Then
                                mNextPage.Enabled = False
                                mPrePage.Enabled = False
                                mGoTopPage.Enabled = False
                                mGoEndPage.Enabled = False
                            End If
                        End If

                    Case System.Windows.Forms.MouseButtons.Left
                        ' Clearing this flag ends the outline drag, so MouseMove stops moving the
                        ' VBar controls.
                        mbolMDFlg = False

                        ' When neither a body nor a box is active, the outline is hidden and the
                        ' delete and property buttons are turned off.
                        If pobjHPT.ActiveBodyIndex = -1 And pobjHPT.ActiveBoxIndex = -1 Then
                            ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
                            ToolBar.Items("TB_GOMI").Enabled = False
                            ToolBar.Items("TB_PROP").Enabled = False
                        Else
                            'BOXの枠線を表示する
                            If VBarTop.Visible = True Then
                                SetPrn = False
                                If pobjHPT.ActiveBodyIndex <> -1 Then
                                    intBodyIndex = pobjHPT.ActiveBodyIndex

                                    '-----------------------------------------------------------
                                    '【目的】再描画の有無チェック
                                    '【判定**前回のマウスダウン時と座標に変化があるか？】
                                    '*ある場合 *継続 *ない場合 *終了
                                    mpointPBox.X = CInt(pobjMF.PixelToMill(CInt(VBarLeft.Left / ViewPar), pintPaperDPI) + 1)
                                    mpointPBox.Y = CInt(pobjMF.PixelToMill(CInt(VBarTop.Top / ViewPar), pintPaperDPI) + 1)
                                    '---------------------------------
                                    If mpointPBox.X <> HPTForm.BodySection(intBodyIndex).X Then
                                        '座標に変更ありの場合設定を行う
                                        SetPrn = True
                                    ElseIf mpointPBox.Y <> HPTForm.BodySection(intBodyIndex).Y Then
                                        ' Only a real change in X or Y is written back, so a click
                                        ' without a drag causes no preview refresh.
                                        SetPrn = True
                                    End If
                                    '*********
                                    If SetPrn = True Then
                                        '座標を設定する
                                        HPTForm.BodySection(intBodyIndex).X = mpointPBox.X
                                        HPTForm.BodySection(intBodyIndex).Y = mpointPBox.Y

                                        '再描画を行う
                                        pobjHPT.RefreshPreview()
                                    End If

                                    ' The header body keeps delete disabled here too, matching the
                                    ' right-click menu rules.
                                    If pobjHPT.ActiveBodyIndex = 1 Then
                                        ToolBar.Items("TB_GOMI").Enabled = False
                                        ToolBar.Items("TB_PROP").Enabled = True
                                    Else
                                        ToolBar.Items("TB_GOMI").Enabled = True
                                        ToolBar.Items("TB_PROP").Enabled = True

                                    End If


                                ElseIf pobjHPT.ActiveBoxIndex <> -1 Then

                                    intBoxIndex = pobjHPT.ActiveBoxIndex

                                    '-----------------------------------------------------------
                                    '【目的】再描画の有無チェック
                                    '【判定**前回のマウスダウン時と座標に変化があるか？】
                                    '*ある場合 *継続 *ない場合 *終了
                                    mpointPBox.X = CInt(pobjMF.PixelToMill(CInt(VBarLeft.Left / ViewPar), pintPaperDPI) + (HPTForm.BoxSection(intBoxIndex).FrameLine) + 1)
                                    ' Boxes also add their FrameLine width, so the stored X and Y
                                    ' lie inside the frame line rather than on the outline.
                                    mpointPBox.Y = CInt(pobjMF.PixelToMill(CInt(VBarTop.Top / ViewPar), pintPaperDPI) + (HPTForm.BoxSection(intBoxIndex).FrameLine) + 1)
                                    '-----------------------------------------------------------
                                    If mpointPBox.X <> HPTForm.BoxSection(intBoxIndex).X Then
                                        '座標に変更ありの場合設定を行う
                                        SetPrn = True
                                    ElseIf mpointPBox.Y <> HPTForm.BoxSection(intBoxIndex).Y Then
                                        SetPrn = True
                                    End If

                                    '------------------------------------------------------------
                                    If SetPrn = True Then
                                        '座標を設定する
                                        HPTForm.BoxSection(intBoxIndex).X = mpointPBox.X
                                        HPTForm.BoxSection(intBoxIndex).Y = mpointPBox.Y

                                        '再描画を行う
                                        pobjHPT.RefreshPreview()
                                    End If
                                    ' Any selected box can be deleted and edited, so both buttons
                                    ' are enabled without a header check.
                                    ToolBar.Items("TB_GOMI").Enabled = True
                                    ToolBar.Items("TB_PROP").Enabled = True
                                End If
                            Else
                                'BODY内であればボディの枠線を表示する
                                If pobjHPT.ActiveBodyIndex <> -1 Then

                                    ' Here the outline was hidden, so the click shows it for the
                                    ' active item. The last argument is True for bodies and False
                                    ' for boxes.
                                    ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
                                    If pobjHPT.ActiveBodyIndex = 1 Then
                                        'ページヘッダー
                                        ToolBar.Items("TB_GOMI").Enabled = False
                                        ToolBar.Items("TB_PROP").Enabled = True
                                    Else
                                        ToolBar.Items("TB_GOMI").Enabled = True
                                        ToolBar.Items("TB_PROP").Enabled = True
                                    End If

                                ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                                    ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
                                    ToolBar.Items("TB_GOMI").Enabled = True
                                    ToolBar.Items("TB_PROP").Enabled = True
                                End If
                            End If
                        End If
                End Select
        End Select
        Exit Sub

ErrorHandle:
        pobjMF.InfoErrorLog("PW:PMU(" & Err.Number & ":" & Err.Description & ")")
        Exit Sub
    End Sub

    Private Sub Paper_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Paper.MouseMove
        Dim InBodyFlg As Boolean

        Dim No As Integer
        Dim tmpL As Integer
        Dim Left, Top, Cx, Cy As Integer
        Dim Mx As Integer

        Left = 0
        Top = 0
        Mx = 0
        tmpL = 0

        On Error GoTo ErrorHandle

        ' The pointer position is kept in CMPointX and CMPointY for the hover hit-test below.
        CMPointX = e.X
        CMPointY = e.Y

        If MBFlg = True Then
            ' The new Left moves the paper by the pointer's distance from CPointX. e.X is relative
            ' to the paper itself, so this keeps the grabbed point under the pointer.
            Left = CInt(Paper.Left + e.X - CPointX)
            ' A paper narrower than the panel is not panned sideways. Otherwise Left is capped at
            ' the 20 pixel margin, and the right edge is kept from moving inside the visible area.
            If Paper.Width < Me.MainPanel.ClientRectangle.Width Then
                Left = Paper.Left
            Else
                If Left < 20 Then
                    Mx = Paper.Width + Left
                    ' If the right edge would fall short of the panel width minus the vertical
                    ' scrollbar, Left is pinned so that edge sits 20 pixels inside. For example,
                    ' with a panel of 800, a scrollbar of 17, a paper of 1000 and a Left of -300,
                    ' Mx is 700, which is below 783, so Left becomes -237.
                    If Mx < Me.MainPanel.Width - NSScroll.Width Then
                        Left = Me.MainPanel.Width - NSScroll.Width - Paper.Width - 20
                    End If
                Else
                    Left = 20
                End If
            End If

            ' The vertical pan repeats the same clamping, using the panel height and the
            ' horizontal scrollbar's height.
            Top = CInt(Paper.Top + e.Y - CPointY)
            If Paper.Height < Me.MainPanel.ClientRectangle.Height Then
                Top = Paper.Top
            Else
                If Top < 20 Then
                    Mx = Paper.Height + Top
                    If Mx < Me.MainPanel.Height - WEScroll.Height Then
                        Top = Me.MainPanel.Height - WEScroll.Height - Paper.Height - 20
                    End If
                Else
                    Top = 20
                End If
            End If

            ' Only X and Y are specified, so the zero width and height passed here leave the
            ' paper's size unchanged.
            Paper.SetBounds(Left, Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

            ' The outline is shown again after the paper moves if a body or box is selected, and
            ' kept hidden otherwise.
            If VBarTop.Visible = True Then
                If pobjHPT.ActiveBodyIndex <> -1 Then
                    ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
                ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                    ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
                End If
            Else
                ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
            End If

        ElseIf mbolMDFlg = True Then
            'ワーキングカーソル作成
            Dim x, y As Integer
            Dim intBoxIndex As Integer
            Dim intBodyIndex As Integer

            '現在のスクロールバーの位置
            x = e.X - mintMPX
            tmpL = pobjMF.PixelToMill(x, pintPaperDPI)
            ' A position left of the device's minimum left margin, compared in millimetres, is
            ' snapped to that margin in pixels. The top edge gets the same check below.
            If HPTForm.DeviceSection.MinMarginLeftMM > tmpL Then
                x = pobjMF.MillToPixel(HPTForm.DeviceSection.MinMarginLeftMM, pintPaperDPI)
            End If

            y = e.Y - mintMPY
            tmpL = pobjMF.PixelToMill(y, pintPaperDPI)
            If HPTForm.DeviceSection.MinMarginTopMM > tmpL Then
                y = pobjMF.MillToPixel(HPTForm.DeviceSection.MinMarginTopMM, pintPaperDPI)
            End If

            VBarTop.Left = x
            VBarTop.Top = y

            ' The four VBar controls form the rectangle. Top and left share the corner, right
            ' starts at the top bar's width, and bottom starts at the left bar's height.
            VBarLeft.Left = VBarTop.Left
            VBarLeft.Top = VBarTop.Top

            VBarRight.Left = VBarTop.Left + VBarTop.Width
            VBarRight.Top = VBarTop.Top

            VBarBottom.Left = VBarLeft.Left
            VBarBottom.Top = VBarLeft.Top + VBarLeft.Height

            x = 0
            y = 0
            Cx = 0
            Cy = 0
            ' The mm values use the same conversion MouseUp uses to commit. Width and height drop
            ' 2 mm for bodies, and for boxes also twice the frame line.
            If pobjHPT.ActiveBodyIndex <> -1 Then
                intBodyIndex = pobjHPT.ActiveBodyIndex

                x = pobjMF.PixelToMill(CInt(VBarLeft.Left / ViewPar), pintPaperDPI) + 1
                y = pobjMF.PixelToMill(CInt(VBarTop.Top / ViewPar), pintPaperDPI) + 1
                Cx = pobjMF.PixelToMill(CInt(VBarTop.Width / ViewPar), pintPaperDPI) - 2
                Cy = pobjMF.PixelToMill(CInt(VBarLeft.Height / ViewPar), pintPaperDPI) - 2

            ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                intBoxIndex = pobjHPT.ActiveBoxIndex

                x = pobjMF.PixelToMill(CInt(VBarLeft.Left / ViewPar), pintPaperDPI) + (HPTForm.BoxSection(intBoxIndex).FrameLine) + 1
                y = pobjMF.PixelToMill(CInt(VBarTop.Top / ViewPar), pintPaperDPI) + (HPTForm.BoxSection(intBoxIndex).FrameLine) + 1
                Cx = pobjMF.PixelToMill(CInt(VBarTop.Width / ViewPar), pintPaperDPI) - (HPTForm.BoxSection(intBoxIndex).FrameLine * 2) - 2
                Cy = pobjMF.PixelToMill(CInt(VBarLeft.Height / ViewPar), pintPaperDPI) - (HPTForm.BoxSection(intBoxIndex).FrameLine * 2) - 2
            End If

            ' The status bar shows the position and size the outline would commit if the mouse
            ' were released now.
            StatusBar.Items("MovePoint").Text = "x:" & x & "mm y:" & y & "mm cx:" & Cx & "mm cy:" & Cy & "mm "
        Else
            InBodyFlg = False

            ' InBodyFlg is reset before the call and read after it to tell a body hit from a box
            ' hit. A result of -1 means nothing is under the pointer.
            No = pobjHPT.CheckBoxPoint(CMPointX, CMPointY, False, InBodyFlg)

            If No = -1 Then
                Paper.Cursor = System.Windows.Forms.Cursors.Default
            Else
                If InBodyFlg = True Then
                    ' The hand cursor appears only in edit mode over a body or box that is not
                    ' already active, marking it as clickable to select.
                    If No = pobjHPT.ActiveBodyIndex Then
                        Paper.Cursor = System.Windows.Forms.Cursors.Default
                    Else
                        If pintPrevShowMode = PSM.SHOWMODE_EDIT Then
                            Paper.Cursor = System.Windows.Forms.Cursors.Hand
                        Else
                            Paper.Cursor = System.Windows.Forms.Cursors.Default
                        End If
                    End If
                Else
                    If No = pobjHPT.ActiveBoxIndex Then
                        Paper.Cursor = System.Windows.Forms.Cursors.Default
                    Else
                        If pintPrevShowMode = PSM.SHOWMODE_EDIT Then
                            Paper.Cursor = System.Windows.Forms.Cursors.Hand
                        Else
                            Paper.Cursor = System.Windows.Forms.Cursors.Default
                        End If
                    End If
                End If
            End If
        End If

        Exit Sub

ErrorHandle:
        pobjMF.InfoErrorLog("PW:PMM(" & Err.Number & ":" & Err.Description & ")")
        Exit Sub
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting Left to twice the primary screen's width puts the preview window beyond that
        ' screen's right edge.
        pfrmPrevWin.Left = Screen.PrimaryScreen.Bounds.Width * 2
    End Sub

End Class
