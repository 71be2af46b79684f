' Builds the about dialog and lays it out in code when it loads. Each control is placed by
' pobjMF.ControlMove relative to the control above it, using a 12-pixel margin and 6-pixel gaps.
' The form height is then taken from the OK button's bottom edge. Text comes from the program
' file's version information through GetMyFileInfo. The two link buttons hand their own caption to
' ShellEx and close the dialog, while the version-check button closes it only when CheckVersion
' returns 1.
Option Strict Off
Option Explicit On
Partial Friend Class AboutWin
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------
    '機能：フォームロード
    '引数：なし
    '戻値：なし
    '備考：
    '--------------------------------------------------------------------------------
    Private Sub AboutWin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim strTmp As String			    'ラベル表示用

        ' The window caption is the file description followed by a fixed suffix, and the same
        ' description becomes the title label.
        Me.Text = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileDescription) & "のバージョン情報"

        'アイコン
        pobjMF.ControlMove(Me.AppIcon, 12, 12)
        'タイトル
        Me.AppTitle.Text = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileDescription)
        ' AutoSize is set before any Size is read, so later placements that depend on a label's
        ' measured height or width see the size of its text.
        Me.AppTitle.AutoSize = True
        pobjMF.ControlMove(Me.AppTitle, Me.AppIcon.Location.X + Me.AppIcon.Size.Width + 12, Me.AppIcon.Location.Y)

        'バージョン
        strTmp = "Version " & pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMajor) & "." & pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMinor) & pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerBuild)
        ' The beta suffix is added only when the global flag is set.
        If pbolBetaFlg = True Then
            strTmp = strTmp & pstrBetaString
        End If
        Me.AppVer.Text = strTmp
        Me.AppVer.AutoSize = True
        ' Right-aligned: X = client width - (label width + 12). With a client width of 400 and a
        ' label 100 wide, X is 288.
        pobjMF.ControlMove(Me.AppVer, Me.ClientSize.Width - (Me.AppVer.Size.Width + 12), Me.AppTitle.Location.Y + Me.AppTitle.Size.Height + 6)

        'ライン
        pobjMF.ControlMove(Me._Label1_3, 12, Me.AppVer.Location.Y + Me.AppVer.Height + 6, Me.ClientSize.Width - 24)
        ' The API version is stored scaled by 100 and shown with two decimals; for example, 895
        ' becomes "8.95".
        Me.HMAPIVer.Text = "秀丸API Version " & Format(pobjHMAPI.Version / 100, "0.00")
        Me.HMAPIVer.AutoSize = True
        pobjMF.ControlMove(Me.HMAPIVer, Me.ClientSize.Width - (Me.HMAPIVer.Size.Width + 12), Me._Label1_3.Location.Y + Me._Label1_3.Size.Height + 6)

        'ライン
        pobjMF.ControlMove(Me._Label1_0, 12, Me.HMAPIVer.Location.Y + Me.HMAPIVer.Height + 6, Me.ClientSize.Width - 24)

        'コピーライト
        Me.AppCopyright.TextAlign = ContentAlignment.BottomCenter
        strTmp = "user@mail.example" & vbCrLf & pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiLegalCopyright)
        Me.AppCopyright.Text = strTmp
        Me.AppCopyright.AutoSize = True
        ' Centred horizontally: X = (client width - label width) / 2.
        pobjMF.ControlMove(Me.AppCopyright, (Me.ClientSize.Width - Me.AppCopyright.Size.Width) / 2, Me._Label1_0.Location.Y + Me._Label1_0.Size.Height + 6)

        'ライン
        pobjMF.ControlMove(Me._Label1_1, 12, Me.AppCopyright.Location.Y + Me.AppCopyright.Height + 6, Me.ClientSize.Width - 24)

        pobjMF.ControlMove(Me.SupportFormKey, Me.ClientSize.Width - (Me.SupportFormKey.Size.Width + 12), Me._Label1_1.Location.Y + Me._Label1_1.Size.Height + 6)
        ' Vertically centres the caption label against its button: Y = button Y + (button height -
        ' label height) / 2. A 30-high button and a 12-high label give an offset of 9.
        pobjMF.ControlMove(Me._Label2_0, 12, Me.SupportFormKey.Location.Y + ((Me.SupportFormKey.Size.Height - Me._Label2_0.Size.Height) / 2))

        pobjMF.ControlMove(Me.SupportSiteKey, Me.ClientSize.Width - (Me.SupportSiteKey.Size.Width + 12), Me.SupportFormKey.Location.Y + Me.SupportFormKey.Size.Height + 6)
        ' VCKey takes SupportSiteKey's left edge, width and height and sits 6 pixels below it.
        Call pobjMF.ControlMove(Me.VCKey, Me.SupportSiteKey.Left, Me.SupportSiteKey.Top + Me.SupportSiteKey.Height + 6, Me.SupportSiteKey.Width, Me.SupportSiteKey.Height)
        pobjMF.ControlMove(Me._Label2_1, 12, Me.SupportSiteKey.Location.Y + ((Me.SupportSiteKey.Size.Height - Me._Label2_1.Size.Height) / 2))

        'ライン
        pobjMF.ControlMove(Me._Label1_2, 12, Me.VCKey.Location.Y + Me.VCKey.Height + 6, Me.ClientSize.Width - 24)

        'OKKey
        pobjMF.ControlMove(Me.OkKey, Me.ClientSize.Width - (Me.OkKey.Size.Width + 12), Me._Label1_2.Location.Y + Me._Label1_2.Height + 6)

        'フォームサイズ
        Dim foSize As Size
        foSize.Width = Me.Size.Width
        ' Size includes the title bar while control positions are client coordinates, so the title
        ' height is added after the 12-pixel bottom margin. The width is left unchanged.
        foSize.Height = Me.OkKey.Top + Me.OkKey.Height + 12 + pobjMF.GetTitleHeight()
        Me.Size = foSize

    End Sub

    '--------------------------------------------------------------------------------
    '機能：OK Keyクリックイベント
    '引数：なし
    '戻値：なし
    '備考：
    '--------------------------------------------------------------------------------
    Private Sub OkKey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkKey.Click
        Me.Close()
    End Sub

    Private Sub SupportSiteKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupportSiteKey.Click
        Dim Ret As Integer
        Dim strFile As String
        strFile = Me.SupportSiteKey.Text
        ' The button's own text is what gets opened, so editing that caption changes the target.
        ' The dialog closes whatever ShellEx returns.
        Ret = pobjMF.ShellEx(strFile, "", MyFunction.SHEX.shexWSNormal)
        Me.Close()
        Exit Sub

    End Sub

    Private Sub SupportFormKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupportFormKey.Click
        Dim Ret As Integer
        Dim strFile As String
        strFile = Me.SupportFormKey.Text
        ' Same pattern as the support-site button, using this button's caption as the target.
        Ret = pobjMF.ShellEx(strFile, "", MyFunction.SHEX.shexWSNormal)
        Me.Close()
        Exit Sub

    End Sub

    Private Sub VCKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VCKey.Click
        Dim objCls As MainCls
        objCls = New MainCls
        ' The window handle is passed as an Int64. Only a result of exactly 1 closes the dialog;
        ' any other value leaves it open.
        If objCls.CheckVersion(Me.Handle.ToInt64) = 1 Then
            Me.Close()
        End If
    End Sub
End Class
