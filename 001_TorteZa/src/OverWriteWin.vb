''' <summary>
''' Asks the user what to do when a file being copied already exists: overwrite it, skip the copy,
''' or take a backup. The answer goes into the shared pintOverWriteResult as 1, 2 or 3 and the
''' window closes. On load, RemoveControl sets the button captions and sizes. It then stacks the
''' info panel and the new-file and existing-file sections top to bottom, places the buttons in a
''' row underneath, and sets the form height to fit.
''' </summary>
Public Class OverWriteWin

    Private Sub OverWriteWin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Layout runs at load, so every position is derived from the form's client width at that
        ' moment.
        RemoveControl()
    End Sub

    Public Sub RemoveControl()
        BackupKey.Text = "バックアップ(&B)"
        ' Each button starts at the standard size. DLabel is given the same caption, and when its
        ' width plus a margin on each side reaches BUTTONWIDTH, that total becomes the button
        ' width. For example, with BUTTONWIDTH 80, FORMMARGIN 8 and a label 70 wide, 86 ≥ 80, so
        ' the button becomes 86.
        BackupKey.Width = pclsCTL.BUTTONWIDTH
        BackupKey.Height = pclsCTL.BUTTONHEIGHT
        DLabel.Text = BackupKey.Text
        If DLabel.Width + pclsCTL.FORMMARGIN * 2 >= pclsCTL.BUTTONWIDTH Then
            BackupKey.Width = DLabel.Width + pclsCTL.FORMMARGIN * 2
        End If
        NoCopyKey.Text = "コピーしない(&N)"
        NoCopyKey.Width = pclsCTL.BUTTONWIDTH
        NoCopyKey.Height = pclsCTL.BUTTONHEIGHT
        DLabel.Text = NoCopyKey.Text
        If DLabel.Width + pclsCTL.FORMMARGIN * 2 >= pclsCTL.BUTTONWIDTH Then
            NoCopyKey.Width = DLabel.Width + pclsCTL.FORMMARGIN * 2
        End If
        OverWriteKey.Text = "上書きする(&O)"
        OverWriteKey.Width = pclsCTL.BUTTONWIDTH
        OverWriteKey.Height = pclsCTL.BUTTONHEIGHT
        DLabel.Text = OverWriteKey.Text
        If DLabel.Width + pclsCTL.FORMMARGIN * 2 >= pclsCTL.BUTTONWIDTH Then
            OverWriteKey.Width = DLabel.Width + pclsCTL.FORMMARGIN * 2
        End If
        '各コントロールの移動
        pobjMF.ControlMove(InfoPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, ClientRectangle.Width - pclsCTL.FORMMARGIN * 2, -1)
        ' InfoLabel gets eight DLabel heights inside the panel with half-margin insets, and the
        ' panel height is then fitted around it.
        pobjMF.ControlMove(InfoLabel, pclsCTL.FORMMARGIN / 2, pclsCTL.FORMMARGIN / 2, (InfoPanel.ClientRectangle.Width - pclsCTL.FORMMARGIN), DLabel.Height * 8)
        InfoPanel.Height = InfoLabel.Top + InfoLabel.Height + pclsCTL.FORMMARGIN / 2
        ' Every control from here is placed a half margin below the one before, so reordering
        ' these calls shifts everything after. The two-high full-width labels divide the sections.
        pobjMF.ControlMove(Label3, InfoPanel.Left, InfoPanel.Top + InfoPanel.Height + pclsCTL.FORMMARGIN / 2, InfoPanel.Width, 2)
        SFileTitle.Text = "新しくコピーするファイル"
        pobjMF.ControlMove(SFileTitle, InfoPanel.Left, Label3.Top + Label3.Height + pclsCTL.FORMMARGIN / 2, InfoPanel.Width, -1)
        pobjMF.ControlMove(SFilename, SFileTitle.Left, SFileTitle.Top + SFileTitle.Height + pclsCTL.FORMMARGIN / 2, -1, -1)
        pobjMF.ControlMove(SFileInfo, SFilename.Left, SFilename.Top + SFilename.Height + pclsCTL.FORMMARGIN / 2, -1, -1)
        pobjMF.ControlMove(Label1, SFileInfo.Left, SFileInfo.Top + SFileInfo.Height + pclsCTL.FORMMARGIN / 2, InfoPanel.Width, 2)
        DFileTitle.Text = "既に存在するファイル"
        pobjMF.ControlMove(DFileTitle, Label1.Left, Label1.Top + Label1.Height + pclsCTL.FORMMARGIN / 2, InfoPanel.Width, -1)
        pobjMF.ControlMove(DFilename, DFileTitle.Left, DFileTitle.Top + DFileTitle.Height + pclsCTL.FORMMARGIN / 2, -1, -1)
        pobjMF.ControlMove(DFileInfo, DFilename.Left, DFilename.Top + DFilename.Height + pclsCTL.FORMMARGIN / 2, -1, -1)
        pobjMF.ControlMove(Label2, DFileInfo.Left, DFileInfo.Top + DFileInfo.Height + pclsCTL.FORMMARGIN / 2, InfoPanel.Width, 2)
        ' Buttons are right-aligned in one row, each placed left of the previous, so their widths
        ' must already be final. The form height then ends a margin and a half below them, plus
        ' the title bar.
        pobjMF.ControlMove(BackupKey, ClientRectangle.Width - (pclsCTL.FORMMARGIN + BackupKey.Width), Label2.Top + Label2.Height + pclsCTL.FORMMARGIN / 2, -1, -1)
        pobjMF.ControlMove(NoCopyKey, BackupKey.Left - (NoCopyKey.Width + pclsCTL.FORMMARGIN / 2), BackupKey.Top, -1, -1)
        pobjMF.ControlMove(OverWriteKey, NoCopyKey.Left - (OverWriteKey.Width + pclsCTL.FORMMARGIN / 2), NoCopyKey.Top, -1, -1)
        '全体の大きさの調整
        Height = BackupKey.Top + BackupKey.Height + pclsCTL.FORMMARGIN + pclsCTL.FORMMARGIN / 2 + pobjMF.GetTitleHeight
    End Sub

    '上書きするボタン
    Private Sub OverWriteKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverWriteKey.Click
        ' 1 records the overwrite choice.
        pintOverWriteResult = 1
        Me.Close()
    End Sub

    'コピーしないボタン
    Private Sub NoCopyKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoCopyKey.Click
        ' 2 records that this file is not copied.
        pintOverWriteResult = 2
        Me.Close()
    End Sub

    'バックアップボタン
    Private Sub BackupKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupKey.Click
        ' 3 records the backup choice.
        pintOverWriteResult = 3
        Me.Close()
    End Sub
End Class
