''' <summary>
''' Settings dialog for a body other than body 1 (pobjHPT.ActiveBodyIndex). Such a body takes its
''' size from body 1, so only its position X and Y are edited, in mm. OK writes them back and
''' refreshes the preview, which saves the template.
''' </summary>
Public Class SubBodyProWin
    Private Sub SubBodyProWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The body must stay within the paper: from the minimum margins up to where body 1's width
        ' and height still fit. For example, paper 210 wide, right margin 5 and Cx 170 give X up to 35.
        With HPTForm.DeviceSection
            SizeOpt0.Minimum = .MinMarginLeftMM
            SizeOpt0.Maximum = .PaperWidthMM - (.MinMarginRightMM + HPTForm.BodySection(1).Cx)
            SizeOpt1.Minimum = .MinMarginTopMM
            SizeOpt1.Maximum = .PaperHeightMM - (.MinMarginBottomMM + HPTForm.BodySection(1).Cy)
        End With

        ' An out-of-range Value throws, so a stored position outside the range shows at its end.
        With HPTForm.BodySection(pobjHPT.ActiveBodyIndex)
            SizeOpt0.Value = Math.Min(Math.Max(CDec(.X), SizeOpt0.Minimum), SizeOpt0.Maximum)
            SizeOpt1.Value = Math.Min(Math.Max(CDec(.Y), SizeOpt1.Minimum), SizeOpt1.Maximum)
        End With
    End Sub

    Private Sub OkKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkKey.Click
        With HPTForm.BodySection(pobjHPT.ActiveBodyIndex)
            .X = SizeOpt0.Value
            .Y = SizeOpt1.Value
        End With
        Me.Close()
        pobjHPT.RefreshPreview()
    End Sub

    Private Sub CancelKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey.Click
        Me.Close()
    End Sub
End Class
