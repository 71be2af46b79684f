' Lets the user move and resize the selected body section or box on the print preview. This can be
' done by dragging four label bars that outline the selection, or by menu commands that snap it to
' the paper's minimum margins. While a drag is active, VBar_MouseMove moves the dragged bar, keeps
' the other three joined to it and shows the result in millimetres on the status bar. VBar_MouseUp
' ends the drag, converts the bar geometry to millimetres and writes back only the dragged edge. A
' body selection (ActiveBodyIndex) is checked before a box selection (ActiveBoxIndex), so the body
' wins if both are set. A body's position lives on the active body entry, but its width and height
' are always read from and written to BodySection(1).
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class PrevWin
    Inherits System.Windows.Forms.Form

#Region "選択枠の辺のドラッグ"
    ''' <summary>
    ''' Ends an edge drag started on one of the four frame labels and commits the new geometry to
    ''' HPTForm. The bars' preview pixels are divided by ViewPar to get paper pixels, then converted
    ''' to millimetres by PixelToMill at pintPaperDPI. Only the dimension the dragged edge controls
    ''' is stored, and RefreshPreview runs only if that value changed.
    ''' </summary>
    Private Sub VBar_MouseUp _
    (ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' pbolMD starts False on every call, so nothing is written unless the dragged edge's value
        ' differs from the stored one.
        Dim pbolMD As Boolean
        Dim pshortAI As Integer
        Dim ctrlS As Label
        Dim strSBI$
        If TypeOf sender Is Label = False Then : Exit Sub
        End If
        ctrlS = DirectCast(sender, Label)
        ' Clearing the flag here stops VBar_MouseMove from moving bars once the button is
        ' released, even though the pointer may still be over a bar.
        mbolMDFlg = False

        ' For a body section the frame sits 1 mm outside the content on each side. Position is
        ' therefore bar + 1 and size is bar - 2. Example: if PixelToMill gives 20 for the left bar
        ' and 150 for the top bar's width, X becomes 21 and the width becomes 148.
        If pobjHPT.ActiveBodyIndex <> -1 Then
            ' CInt rounds halves to even, so with ViewPar 2 a bar at 201 pixels becomes paper
            ' pixel 100, not 101.
            mpointPBox.X = pobjMF.PixelToMill( _
                                CInt(Me.VBarLeft.Left / ViewPar), pintPaperDPI) + 1

            mpointPBox.Y = pobjMF.PixelToMill( _
                                CInt(Me.VBarTop.Top / ViewPar), pintPaperDPI) + 1

            msizePBox.Width = pobjMF.PixelToMill( _
                                CInt(Me.VBarTop.Width / ViewPar), pintPaperDPI) - 2

            msizePBox.Height = pobjMF.PixelToMill( _
                                CInt(Me.VBarLeft.Height / ViewPar), pintPaperDPI) - 2

            strSBI = ctrlS.Name
            ' Only the edge that was dragged is compared, so a rounding difference on the other
            ' edges cannot trigger a write.
            Select Case strSBI
                Case "VBarTop"
                    If mpointPBox.Y <> HPTForm.BodySection _
                    (pobjHPT.ActiveBodyIndex).Y Then
                        pbolMD = True
                    End If
                Case "VBarLeft"
                    If mpointPBox.X <> HPTForm.BodySection _
                    (pobjHPT.ActiveBodyIndex).X Then
                        pbolMD = True
                    End If
                Case "VBarRight"
                    ' Width and height are compared against BodySection(1), matching where the
                    ' body's size is stored elsewhere in this class.
                    If msizePBox.Width <> HPTForm.BodySection(1).Cx Then
                        pbolMD = True
                    End If
                Case "VBarBottom"
                    If msizePBox.Height <> HPTForm.BodySection(1).Cy Then
                        pbolMD = True
                    End If
            End Select
            If pbolMD Then
                Select Case strSBI
                    ' Dragging the top edge moves Y and also changes the height, because the
                    ' bottom edge stays where it was. Dragging the left edge likewise changes both
                    ' X and width. The right and bottom edges change only the size.
                    Case "VBarTop"
                        HPTForm.BodySection(pobjHPT.ActiveBodyIndex).Y = mpointPBox.Y
                        HPTForm.BodySection(1).Cy = pobjMF.PixelToMill( _
                            CInt(Me.VBarLeft.Height / ViewPar), pintPaperDPI) - 2

                    Case "VBarLeft"
                        HPTForm.BodySection(pobjHPT.ActiveBodyIndex).X = mpointPBox.X
                        HPTForm.BodySection(1).Cx = pobjMF.PixelToMill( _
                            CInt(Me.VBarTop.Width / ViewPar), pintPaperDPI) - 2

                    Case "VBarRight"
                        HPTForm.BodySection(1).Cx = pobjMF.PixelToMill( _
                            CInt(Me.VBarTop.Width / ViewPar), pintPaperDPI) - 2

                    Case "VBarBottom"
                        HPTForm.BodySection(1).Cy = pobjMF.PixelToMill( _
                            CInt(Me.VBarLeft.Height / ViewPar), pintPaperDPI) - 2
                End Select
                pobjHPT.RefreshPreview()
            End If

        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then

            ' For a box, the frame line thickness is also removed on each side. Example: with
            ' FrameLine 3, a left bar worth 20 mm gives X = 20 + 3 + 1 = 24, and a top-bar width
            ' worth 50 mm gives Cx = 50 - 6 - 2 = 42.
            pshortAI = pobjHPT.ActiveBoxIndex
            mpointPBox.X = pobjMF.PixelToMill( _
                                CInt(Me.VBarLeft.Left / ViewPar), pintPaperDPI) + _
                                HPTForm.BoxSection(pshortAI).FrameLine + 1

            mpointPBox.Y = pobjMF.PixelToMill( _
                                CInt(Me.VBarTop.Top / ViewPar), pintPaperDPI) + _
                                HPTForm.BoxSection(pshortAI).FrameLine + 1

            msizePBox.Width = pobjMF.PixelToMill( _
                                CInt(Me.VBarTop.Width / ViewPar), pintPaperDPI) - _
                                HPTForm.BoxSection(pshortAI).FrameLine * 2 - 2

            msizePBox.Height = pobjMF.PixelToMill( _
                                CInt(Me.VBarLeft.Height / ViewPar), pintPaperDPI) - _
                                HPTForm.BoxSection(pshortAI).FrameLine * 2 - 2

            strSBI = ctrlS.Name
            Select Case strSBI
                Case "VBarTop"
                    If mpointPBox.Y <> HPTForm.BoxSection(pshortAI).Y Then
                        pbolMD = True
                    End If
                Case "VBarLeft"
                    If mpointPBox.X <> HPTForm.BoxSection(pshortAI).X Then
                        pbolMD = True
                    End If
                Case "VBarRight"
                    If msizePBox.Width <> HPTForm.BoxSection(pshortAI).Cx Then
                        pbolMD = True
                    End If
                Case "VBarBottom"
                    If msizePBox.Height <> HPTForm.BoxSection(pshortAI).Cy Then
                        pbolMD = True
                    End If
            End Select
            If pbolMD Then
                Select Case strSBI
                    Case "VBarTop"
                        HPTForm.BoxSection(pshortAI).Y = mpointPBox.Y
                        HPTForm.BoxSection(pshortAI).Cy = _
                                pobjMF.PixelToMill(CInt(Me.VBarLeft.Height / ViewPar), pintPaperDPI) - _
                                    HPTForm.BoxSection(pshortAI).FrameLine * 2 - 2

                    Case "VBarLeft"
                        HPTForm.BoxSection(pshortAI).X = mpointPBox.X
                        HPTForm.BoxSection(pshortAI).Cx = _
                                pobjMF.PixelToMill(CInt(Me.VBarTop.Width / ViewPar), pintPaperDPI) - _
                                  HPTForm.BoxSection(pshortAI).FrameLine * 2 - 2

                    Case "VBarRight"
                        HPTForm.BoxSection(pshortAI).Cx = _
                                pobjMF.PixelToMill(CInt(Me.VBarTop.Width / ViewPar), pintPaperDPI) - _
                                    HPTForm.BoxSection(pshortAI).FrameLine * 2 - 2

                    Case "VBarBottom"
                        HPTForm.BoxSection(pshortAI).Cy = _
                                pobjMF.PixelToMill(CInt(Me.VBarLeft.Height / ViewPar), pintPaperDPI) - _
                                    HPTForm.BoxSection(pshortAI).FrameLine * 2 - 2
                End Select
                pobjHPT.RefreshPreview()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Tracks the pointer while mbolMDFlg is set and moves the dragged bar. It resizes the
    ''' adjoining bars so the four labels still form a closed rectangle, then reports the would-be
    ''' position and size. Nothing is written to HPTForm here; that happens in VBar_MouseUp.
    ''' </summary>
    Private Sub VBar_MouseMove _
       (ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Any runtime error is logged and execution resumes at the next statement, so one failing
        ' step does not abort the drag.
        On Error GoTo PW_Err

        If mbolMDFlg Then

            Dim intPX As Integer
            Dim intPY As Integer
            Dim intPW As Integer
            Dim intPH As Integer
            Dim posMP As Point
            Dim ctrlS As Label
            Dim strSBI$
            Dim shortAI%
            Dim shortABI%

            ' MousePosition is in screen coordinates. mintMPX and mintMPY are subtracted from it
            ' so the bar keeps its offset from the pointer.
            posMP = MousePosition
            If TypeOf sender Is Label = False Then : Exit Sub
            End If
            ctrlS = DirectCast(sender, Label)
            strSBI = ctrlS.Name
            Select Case strSBI
                Case "VBarTop"
                    ' The top and left edges are clamped to stay at least 10 pixels before the
                    ' opposite edge. Example: with VBarBottom.Top at 300 and a requested top of
                    ' 295, the gap 5 is under 10, so VBarTop.Top is set to 290.
                    If VBarBottom.Top - (posMP.Y - mintMPY) < 10 Then
                        VBarTop.Top = VBarBottom.Top - 10
                        VBarLeft.Top = VBarTop.Top
                        VBarLeft.Height = VBarBottom.Top - VBarTop.Top
                        VBarRight.Top = VBarTop.Top
                        VBarRight.Height = VBarLeft.Height
                    Else
                        VBarTop.Top = posMP.Y - mintMPY
                        ' Left and right bars start at the top bar and stretch to the bottom bar,
                        ' so their height must follow every change to the top.
                        VBarLeft.Top = VBarTop.Top
                        VBarLeft.Height = VBarBottom.Top - VBarTop.Top
                        VBarRight.Top = VBarTop.Top
                        VBarRight.Height = VBarLeft.Height
                    End If

                Case "VBarLeft"
                    If VBarRight.Left - (posMP.X - mintMPX) < 10 Then
                        VBarLeft.Left = VBarRight.Left - 10
                        VBarTop.Left = VBarLeft.Left
                        VBarTop.Width = VBarRight.Left - VBarLeft.Left
                        VBarBottom.Left = VBarTop.Left
                        VBarBottom.Width = VBarTop.Width
                    Else
                        VBarLeft.Left = posMP.X - mintMPX
                        VBarTop.Left = VBarLeft.Left
                        VBarTop.Width = VBarRight.Left - VBarLeft.Left
                        VBarBottom.Left = VBarTop.Left
                        VBarBottom.Width = VBarTop.Width
                    End If

                Case "VBarRight"
                    ' Math.Max enforces the same 10-pixel minimum from the left edge. Only the
                    ' widths of the top and bottom bars need updating, because their Left stays
                    ' put.
                    VBarRight.Left = Math.Max(posMP.X - mintMPX, VBarLeft.Left + 10)
                    VBarTop.Width = VBarRight.Left - VBarLeft.Left
                    VBarBottom.Width = VBarTop.Width

                Case "VBarBottom"
                    ' Math.Max keeps the bottom bar at least 10 pixels below the top bar, and the
                    ' side bars' height is recomputed from the gap.
                    VBarBottom.Top = Math.Max(posMP.Y - mintMPY, VBarTop.Top + 10)
                    VBarLeft.Height = VBarBottom.Top - VBarTop.Top
                    VBarRight.Height = VBarLeft.Height
            End Select
            ' The readouts are reset first so the status bar shows zeros when neither a body nor a
            ' box is active.
            intPX = 0 : intPY = 0 : intPW = 0 : intPH = 0
            ' These conversions repeat the ones in VBar_MouseUp, so the status bar shows exactly
            ' what will be stored on release. Any change to the offsets must be made in both
            ' places.
            If pobjHPT.ActiveBodyIndex <> -1 Then
                shortABI = pobjHPT.ActiveBodyIndex
                intPX = pobjMF.PixelToMill _
                            (CInt(VBarLeft.Left / ViewPar), pintPaperDPI) + 1
                intPY = pobjMF.PixelToMill _
                            (CInt(VBarTop.Top / ViewPar), pintPaperDPI) + 1
                intPW = pobjMF.PixelToMill _
                            (CInt(VBarTop.Width / ViewPar), pintPaperDPI) - 2
                intPH = pobjMF.PixelToMill _
                            (CInt(VBarLeft.Height / ViewPar), pintPaperDPI) - 2

            ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                shortAI = pobjHPT.ActiveBoxIndex
                intPX = pobjMF.PixelToMill _
                            (CInt(VBarLeft.Left / ViewPar), pintPaperDPI) + _
                                HPTForm.BoxSection(shortAI).FrameLine + 1
                intPY = pobjMF.PixelToMill _
                            (CInt(VBarTop.Top / ViewPar), pintPaperDPI) + _
                                HPTForm.BoxSection(shortAI).FrameLine + 1
                intPW = pobjMF.PixelToMill _
                            (CInt(VBarTop.Width / ViewPar), pintPaperDPI) - _
                                HPTForm.BoxSection(shortAI).FrameLine * 2 - 2
                intPH = pobjMF.PixelToMill _
                            (CInt(VBarLeft.Height / ViewPar), pintPaperDPI) - _
                                HPTForm.BoxSection(shortAI).FrameLine * 2 - 2
            End If

            ' The status bar item keyed "MovePoint" shows position and size in millimetres.
            ' Example text: "x:21mm y:31mm cx:148mm cy:98mm ".
            StatusBar.Items.Item("MovePoint").Text = _
                                     "x:" & intPX & "mm y:" & intPY & "mm " & _
                                     "cx:" & intPW & "mm " & _
                                     "cy:" & intPH & "mm "
            ' DoEvents lets the moved labels and the status bar repaint during a continuous drag.
            Application.DoEvents()
        End If

        Exit Sub

PW_Err:
        With pobjMF
            .InfoErrorLog _
            ("PW:VMM(" & Err.Number & ":" & Err.Description & ")")
        End With
        Err.Clear()
        Resume Next

    End Sub

#End Region

#Region "挿入したオブジェクトの位置とサイズ調整"
    ''' <summary>
    ''' Aligns the bottom edge with the bottom margin by setting Y to the paper height minus the
    ''' bottom margin minus the object's height. Example: paper 297, margin 5 and height 100 give Y
    ''' = 192. For a box the stored height Cy is used as is, with no frame line adjustment.
    ''' </summary>
    Private Sub mAddBottom_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
            Handles mAddBottom.Click
        Dim shortAreaH As Integer
        Dim intSidelessH As Integer
        Dim intDefY As Integer
        shortAreaH = HPTForm.DeviceSection.PaperHeightMM - _
                                     HPTForm.DeviceSection.MinMarginBottomMM
        If pobjHPT.ActiveBodyIndex <> -1 Then
            intSidelessH = HPTForm.BodySection(1).Cy
            intDefY = shortAreaH - intSidelessH
            HPTForm.BodySection(pobjHPT.ActiveBodyIndex).Y = intDefY

        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            intSidelessH = HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).Cy
            intDefY = shortAreaH - intSidelessH
            HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).Y = intDefY
        End If
        pobjHPT.RefreshPreview()
    End Sub

    ''' <summary>
    ''' Stretches the object to the full printable height between the top and bottom margins.
    ''' Example: paper 297 with margins 5 and 5 gives 287 mm. A body gets Y = 5 and height 287. A
    ''' box with FrameLine 2 gets Y = 7 and Cy = 283, so its frame stays inside the margins.
    ''' </summary>
    Private Sub mAddHeight_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
            Handles mAddHeight.Click
        Dim intAreaH As Integer

        intAreaH = HPTForm.DeviceSection.PaperHeightMM - _
                        (HPTForm.DeviceSection.MinMarginTopMM + _
                                 HPTForm.DeviceSection.MinMarginBottomMM)
        If pobjHPT.ActiveBodyIndex <> -1 Then
            HPTForm.BodySection(pobjHPT.ActiveBodyIndex).Y = _
                     HPTForm.DeviceSection.MinMarginTopMM
            HPTForm.BodySection(1).Cy = intAreaH

        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            Dim intABI%
            intABI = pobjHPT.ActiveBoxIndex
            HPTForm.BoxSection(intABI).Y = _
                    HPTForm.DeviceSection.MinMarginTopMM + _
                          HPTForm.BoxSection(intABI).FrameLine
            HPTForm.BoxSection(intABI).Cy = _
                   intAreaH - HPTForm.BoxSection(intABI).FrameLine * 2
        End If
        pobjHPT.RefreshPreview()
    End Sub

    ''' <summary>
    ''' Moves the object to the left margin. A box is shifted right by its frame line so the outer
    ''' edge of the frame lands on the margin.
    ''' </summary>
    Private Sub mAddLeft_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
        Handles mAddLeft.Click
        If pobjHPT.ActiveBodyIndex <> -1 Then
            HPTForm.BodySection(pobjHPT.ActiveBodyIndex).X = _
                                         HPTForm.DeviceSection.MinMarginLeftMM
        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            Dim shortABI%
            shortABI = pobjHPT.ActiveBoxIndex
            HPTForm.BoxSection(shortABI).X = _
                              HPTForm.DeviceSection.MinMarginLeftMM + _
                                    HPTForm.BoxSection(shortABI).FrameLine
        End If
        pobjHPT.RefreshPreview()
    End Sub

    ''' <summary>
    ''' Aligns the right edge with the right margin by setting X to the paper width minus the right
    ''' margin minus the object's width. Example: paper 210, margin 5 and width 100 give X = 105.
    ''' Only X changes; the width stays the same.
    ''' </summary>
    Private Sub mAddRight_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
        Handles mAddRight.Click
        Dim intAreaW As Integer
        Dim intSidelessW As Integer
        Dim intDefX As Integer
        intAreaW = HPTForm.DeviceSection.PaperWidthMM - _
                        HPTForm.DeviceSection.MinMarginRightMM

        If pobjHPT.ActiveBodyIndex <> -1 Then
            intSidelessW = HPTForm.BodySection(1).Cx
            intDefX = intAreaW - intSidelessW
            HPTForm.BodySection(pobjHPT.ActiveBodyIndex).X = intDefX

        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            intSidelessW = HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).Cx
            intDefX = intAreaW - intSidelessW
            HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).X = intDefX
        End If

        pobjHPT.RefreshPreview()
    End Sub

    ''' <summary>
    ''' Moves the object to the top margin. A box is shifted down by its frame line, as with left
    ''' alignment.
    ''' </summary>
    Private Sub mAddUpper_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
        Handles mAddUpper.Click
        If pobjHPT.ActiveBodyIndex <> -1 Then
            HPTForm.BodySection(pobjHPT.ActiveBodyIndex).Y = _
                                         HPTForm.DeviceSection.MinMarginTopMM
        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            Dim shortABI%
            shortABI = pobjHPT.ActiveBoxIndex
            HPTForm.BoxSection(shortABI).Y = _
                              HPTForm.DeviceSection.MinMarginTopMM + _
                                    HPTForm.BoxSection(shortABI).FrameLine
        End If
        pobjHPT.RefreshPreview()
    End Sub

    ''' <summary>
    ''' Fills the whole printable area. Both dimensions are computed first, then position and size
    ''' are set for the active object. For a box, X and Y are inset by one frame line and Cx and Cy
    ''' are reduced by two, so the frame fits inside the margins.
    ''' </summary>
    Private Sub mAddWH_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
        Handles mAddWH.Click
        Dim intAreaW As Integer = 0
        Dim intAreaH As Integer = 0
        intAreaW = HPTForm.DeviceSection.PaperWidthMM - _
                        (HPTForm.DeviceSection.MinMarginLeftMM + _
                                  HPTForm.DeviceSection.MinMarginRightMM)
        intAreaH = HPTForm.DeviceSection.PaperHeightMM - _
                        (HPTForm.DeviceSection.MinMarginTopMM + _
                                 HPTForm.DeviceSection.MinMarginBottomMM)

        If pobjHPT.ActiveBodyIndex <> -1 Then
            With HPTForm
                .BodySection(pobjHPT.ActiveBodyIndex).X = _
                                      .DeviceSection.MinMarginLeftMM
                .BodySection(pobjHPT.ActiveBodyIndex).Y = _
                                      .DeviceSection.MinMarginTopMM
                .BodySection(1).Cx = intAreaW
                .BodySection(1).Cy = intAreaH
            End With

        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            Dim intABI%
            intABI = pobjHPT.ActiveBoxIndex
            HPTForm.BoxSection(intABI).X = _
                            HPTForm.DeviceSection.MinMarginLeftMM + _
                                   HPTForm.BoxSection(intABI).FrameLine
            HPTForm.BoxSection(intABI).Cx = _
                    intAreaW - HPTForm.BoxSection(intABI).FrameLine * 2
            HPTForm.BoxSection(intABI).Y = _
                            HPTForm.DeviceSection.MinMarginTopMM + _
                                   HPTForm.BoxSection(intABI).FrameLine
            HPTForm.BoxSection(intABI).Cy = _
                     intAreaH - HPTForm.BoxSection(intABI).FrameLine * 2

        End If
        pobjHPT.RefreshPreview()
    End Sub

    ''' <summary>
    ''' Stretches the object to the printable width between the left and right margins. Only X and
    ''' the width change; Y and the height are kept.
    ''' </summary>
    Private Sub mAddWidth_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
        Handles mAddWidth.Click
        Dim intAreaW As Integer

        intAreaW = HPTForm.DeviceSection.PaperWidthMM - _
                        (HPTForm.DeviceSection.MinMarginLeftMM + _
                                HPTForm.DeviceSection.MinMarginRightMM)
        If pobjHPT.ActiveBodyIndex <> -1 Then
            HPTForm.BodySection(pobjHPT.ActiveBodyIndex).X = _
                                    HPTForm.DeviceSection.MinMarginLeftMM
            HPTForm.BodySection(1).Cx = intAreaW
        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            Dim shortABI%
            shortABI = pobjHPT.ActiveBoxIndex
            HPTForm.BoxSection(shortABI).X = _
                             HPTForm.DeviceSection.MinMarginLeftMM + _
                                 HPTForm.BoxSection(shortABI).FrameLine
            HPTForm.BoxSection(shortABI).Cx = _
                     intAreaW - HPTForm.BoxSection(shortABI).FrameLine * 2
        End If
        pobjHPT.RefreshPreview()
    End Sub
#End Region

#Region "レングス"

    ''' <summary>
    ''' Makes body section 1 the selection if nothing is selected or a box is selected, then opens
    ''' BodyProWin modally. If a body is already active, it stays active and the dialog opens
    ''' directly.
    ''' </summary>
    Private Sub mBodyPro_Click _
        (ByVal sender As Object, ByVal e As EventArgs)
        If pobjHPT.ActiveBodyIndex = -1 And _
           pobjHPT.ActiveBoxIndex = -1 Then
            pobjHPT.ActiveBodyIndex = 1
            pobjHPT.ActiveBoxIndex = -1
            ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)

        ElseIf pobjHPT.ActiveBodyIndex = -1 AndAlso _
               pobjHPT.ActiveBoxIndex <> -1 Then
            pobjHPT.ActiveBodyIndex = 1
            pobjHPT.ActiveBoxIndex = -1
            ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
            ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
        End If

        ' A new BodyProWin is created on every call, so each opening starts from a fresh dialog
        ' instance.
        pfrmBodyProWin = Nothing
        pfrmBodyProWin = New BodyProWin
        pfrmBodyProWin.ShowDialog()
    End Sub

    ''' <summary>
    ''' Places the object vertically by integer halves: Y is half the printable height minus half
    ''' the object's height. Example: printable height 287 and height 100 give 143 - 50 = 93. Each
    ''' half is truncated separately, so an odd height loses up to 1 mm.
    ''' </summary>
    Private Sub mCentering_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
        Handles mCentering.Click
        Dim intAreaH As Integer
        Dim intSidelessH As Integer
        Dim intDefY As Integer
        intAreaH = HPTForm.DeviceSection.PaperHeightMM - _
                        (HPTForm.DeviceSection.MinMarginTopMM + _
                        HPTForm.DeviceSection.MinMarginBottomMM)
        If pobjHPT.ActiveBodyIndex <> -1 Then
            intSidelessH = HPTForm.BodySection(1).Cy
            intDefY = intAreaH \ 2 - intSidelessH \ 2
            HPTForm.BodySection(pobjHPT.ActiveBodyIndex).Y = intDefY

        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            intSidelessH = HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).Cy
            intDefY = intAreaH \ 2 - intSidelessH \ 2
            HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).Y = intDefY
        End If

        pobjHPT.RefreshPreview()
    End Sub

    ''' <summary>
    ''' Horizontal version of the centring above: X is half the printable width minus half the
    ''' object's width. Example: printable width 200 and width 61 give 100 - 30 = 70.
    ''' </summary>
    Private Sub mCentering2_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
        Handles mCentering2.Click
        Dim intAreaW As Integer
        Dim intSidelessW As Integer
        Dim intDefX As Integer
        intAreaW = HPTForm.DeviceSection.PaperWidthMM - _
                        (HPTForm.DeviceSection.MinMarginLeftMM + _
                               HPTForm.DeviceSection.MinMarginRightMM)
        If pobjHPT.ActiveBodyIndex <> -1 Then
            intSidelessW = HPTForm.BodySection(1).Cx
            intDefX = intAreaW \ 2 - intSidelessW \ 2
            HPTForm.BodySection(pobjHPT.ActiveBodyIndex).X = intDefX

        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            intSidelessW = HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).Cx
            intDefX = intAreaW \ 2 - intSidelessW \ 2
            HPTForm.BoxSection(pobjHPT.ActiveBoxIndex).X = intDefX
        End If

        pobjHPT.RefreshPreview()

    End Sub

    ''' <summary>
    ''' MoveBox moves the active box to the Top position of HPTCls's ordering and returns the box's
    ''' new index. Storing that index as ActiveBoxIndex keeps the same box selected after the
    ''' reorder.
    ''' </summary>
    Private Sub mMoveFront_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
        Handles mMoveFront.Click
        Dim i%
        With pobjHPT
            i = .MoveBox(.ActiveBoxIndex, HPTCls.MBMP.Top)
            .ActiveBoxIndex = i
            .RefreshPreview()
        End With
    End Sub

    ''' <summary>
    ''' Same as mMoveFront_Click but to the Bottom position. The returned index is reapplied so the
    ''' selection follows the moved box.
    ''' </summary>
    Private Sub mMoveRear_Click _
        (ByVal sender As Object, ByVal e As EventArgs) _
        Handles mMoveRear.Click
        Dim i%
        With pobjHPT
            i = .MoveBox _
                        (pobjHPT.ActiveBoxIndex, HPTCls.MBMP.Bottom)
            .ActiveBoxIndex = i
            .RefreshPreview()
        End With
    End Sub
#End Region

End Class
