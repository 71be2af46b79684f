''' <summary>
''' Runs a one-window installer and uninstaller. MainWin_Load chooses the mode from the first
''' command-line argument. The install and uninstall modes show a panel and wait for OkKey or
''' OkKey2; the helper modes (/asmreg, /unasmreg, /u, /swcode, /swsave, /startup, /unstartup) do
''' their work and end the process straight away. During an install, every step that can be undone
''' is appended to a setup log as a tagged comma-separated line, and an Uninstall registry key is
''' written whose UninstallString restarts this program with /u and that log. Uninstalling and
''' EndSetup's rollback both read the log from the bottom up and undo each tag. Shared state is kept
''' in p-prefixed variables and psttSetup.
''' </summary>
Public Class MainWin

    ''' <summary>
    ''' Runs on every close, whatever the mode. It removes the temporary 32-bit registration tool.
    ''' Then, for each of the two helper executables in the system folder, it scans every subkey of
    ''' the machine-wide Uninstall key. It deletes the file only when no UninstallString mentions
    ''' it, so a copy that another installed program still uses is kept.
    ''' </summary>
    Private Sub MainWin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Dim intCount As Integer
        Dim strF() As String
        Dim strReg As String
        Dim bolFind As Boolean

        ' pstrAsmReg32Path is built near the end of MainWin_Load, and MakeRegTool fills it only on
        ' 64-bit systems. The delete runs in any case and is given NoMessage, like the other
        ' deletes here.
        pclsFS.DeleteFile(pstrAsmReg32Path, FSCls.FILEDELETEMODE.NoMessage)

        intCount = 0
        ' ReDim to -1 gives an empty array object rather than Nothing, so strF.Length reads 0
        ' instead of failing when there are no subkeys.
        ReDim strF(-1)
        strReg = ""
        bolFind = False

        'setup_s.exeがアンインストール情報で使われていなければ削除
        If True = pclsFS.CheckFile(pstrSystemFolder & "\setup_s.exe") Then
            pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
            pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
            ' GetSubkeys fills strF with the names of the Uninstall subkeys. The loop below is
            ' driven only by strF.Length, and intCount is then reused as the loop index.
            intCount = pclsREG.GetSubkeys(strF)
            ' With no Uninstall subkeys the scan is skipped and the file is left in place, because
            ' deletion happens only inside this branch.
            If Not (0 = strF.Length) Then
                For intCount = 0 To (strF.Length - 1)
                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strF(intCount)
                    pclsREG.GetValue("UninstallString", "", strReg)
                    ' This is a case-insensitive substring test on the file name with its leading
                    ' backslash, so an UninstallString that runs this file from any folder counts
                    ' as a user. For example, "C:\WINDOWS\system32\SETUP_S.EXE /u x.log"
                    ' lowercases to a match.
                    If (0 <> InStr(1, LCase(strReg), "\setup_s.exe")) Then
                        bolFind = True
                        Exit For
                    End If
                Next intCount
                ' The delete happens only after every entry was read without a hit. Exit For above
                ' leaves bolFind True on the first hit and skips the delete.
                If (bolFind = False) Then
                    pclsFS.DeleteFile(pstrSystemFolder & "\setup_s.exe", FSCls.FILEDELETEMODE.NoMessage)
                End If
            End If
        End If

        'torteza.exeがアンインストール情報で使われていなければ削除
        bolFind = False
        ' Same scan for the second executable. bolFind was reset just above, so a hit in the first
        ' scan cannot protect this file.
        If True = pclsFS.CheckFile(pstrSystemFolder & "\torteza.exe") Then
            pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
            pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
            intCount = pclsREG.GetSubkeys(strF)
            If Not (0 = strF.Length) Then
                For intCount = 0 To (strF.Length - 1)
                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strF(intCount)
                    pclsREG.GetValue("UninstallString", "", strReg)
                    ' Here the search text is the full lowercased system-folder path plus the file
                    ' name. An UninstallString pointing to a copy in another folder does not keep
                    ' this one, unlike the bare-name test of the first scan.
                    If (0 <> InStr(1, LCase(strReg), LCase(pstrSystemFolder & "\torteza.exe"))) Then
                        bolFind = True
                        Exit For
                    End If
                Next intCount
                If (bolFind = False) Then
                    pclsFS.DeleteFile(pstrSystemFolder & "\torteza.exe", FSCls.FILEDELETEMODE.NoMessage)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the scale factor, file names, folders and the error file. It then dispatches on
    ''' strCL(0). Install and uninstall lay out their panel and leave the form open; every other
    ''' mode, and every failed check, ends the process with End before the help texts and button
    ''' enabling at the bottom. OkKey and CancelKey stay disabled until the last lines, so a path
    ''' that stops early never leaves a usable install button behind.
    ''' </summary>
    Private Sub MainWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any runtime error in Load jumps to MainWin_Load_Error, which shows one generic message
        ' and ends the program. No partial state is rolled back at this stage because nothing has
        ' been installed yet.
        On Error GoTo MainWin_Load_Error

        Dim strCL() As String
        Dim adblScaleW As Double
        Dim strMsg As String
        Dim strTemp As String
        Dim colCLString As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim intI As Integer
        Dim intPos As Integer
        Dim strFileInfo() As String
        Dim strOneFile() As String
        Dim intRead As Integer
        Dim strHelpText As String

        strMsg = ""
        ' Eleven slots, indexes 0 to 10. Unused slots stay Nothing, which VB string comparison
        ' treats as "". So tests such as "" = strCL(2), and the /u rebuild loop's stop test, see
        ' missing arguments as empty.
        ReDim strCL(10)

        '基準スケールを計算
        adblScaleW = 1
        ' ScaleLabel's width is compared with 71, and the ratio becomes the scale factor; a width
        ' of exactly 71 keeps the factor at 1. For example, a width of 142 gives 2.0, so the form
        ' below becomes 900 by 800 before the mode branches recompute its height.
        If (Not (ScaleLabel.Width = 71)) Then
            adblScaleW = ScaleLabel.Width / 71
        End If
        ' The factor is stored twice: in pintScaleW for this form's own sizing, and in
        ' pclsCTL.SIZEPARAM for the control helper.
        pintScaleW = adblScaleW
        pclsCTL.SIZEPARAM = adblScaleW

        '自身のファイル名を取得
        pstrMyFilename = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileName)
        ' Everything up to the last backslash of the path from GetMyFileInfo is cut and the rest
        ' is lowercased. For example, "C:\Temp\Setup.EXE" becomes "setup.exe". This name is later
        ' used to find the temp copy in /u, to build UninstallString, and to delete the installed
        ' copy on uninstall.
        intPos = InStrRev(pstrMyFilename, "\")
        If (0 <> intPos) Then
            pstrMyFilename = Mid(pstrMyFilename, intPos + 1)
        End If
        pstrMyFilename = LCase(pstrMyFilename)

        'ログファイルのファイル名を取得
        pstrLogHead = pstrMyFilename
        ' The log head is the name before the last dot; for example, "setup.exe" gives "setup". It
        ' names the error file here and the setup logs (setup.log, setup1.log, and so on) chosen
        ' in OkKey_Click.
        intPos = InStrRev(pstrLogHead, ".")
        pstrLogHead = Mid(pstrLogHead, 1, intPos - 1)
        ' The error file goes next to the running exe; for example, C:\Temp\setup.err when the
        ' program runs from C:\Temp.
        pobjMF.ErrorFileName = My.Application.Info.DirectoryPath _
                           & "\" & pstrLogHead & ".err"

        ' The system folder is the place FormClosed checks for the two helper executables;
        ' pstrTempFolder is where /u copies this program and where asmreg.log is polled.
        pstrSystemFolder = pclsFS.GetSystemFolder()
        pstrTempFolder = pobjMF.GetTempPath(True)

        ' pbolX64Flg decides whether the 32-bit registration tool is made at the end of Load. It
        ' also decides whether EndSetup and OkKey2_Click run a second unregistration with that
        ' tool.
        pbolX64Flg = pobjMF.IsX64()

        '各種必要情報を取得
        Me.Width = CInt(450 * pintScaleW)
        ' These are provisional sizes scaled by the factor. The install and uninstall branches
        ' recompute Height from the bottom of their lowest button.
        Me.Height = CInt(400 * pintScaleW)

        pobjMF.MoveDesktopCenter(Me)

        ' All three panels start hidden and are stretched over the client area. Each mode makes
        ' visible only the one it needs.
        InstallPanel.Visible = False
        UnInstallPanel.Visible = False
        InfoPanel.Visible = False

        pobjMF.ControlMove(InstallPanel, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        pobjMF.ControlMove(UnInstallPanel, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        pobjMF.ControlMove(InfoPanel, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

        ' Arguments are copied into strCL. A run with no arguments behaves as "/install
        ' setup.ini".
        colCLString = My.Application.CommandLineArgs
        If (colCLString.Count = 0) Then
            'デバッグ用
            strCL(0) = "/install"
            strCL(1) = "setup.ini"
        Else
            For intI = 0 To colCLString.Count - 1
                ' With UBound 10, the copy stops once intI reaches 9. So at most nine arguments
                ' (indexes 0 to 8) are kept, and slots 9 and 10 always stay empty.
                If ((UBound(strCL) - 1) <= intI) Then
                    Exit For
                Else
                    strCL(intI) = colCLString.Item(intI)
                End If
            Next
        End If

        'uninstall起動用インストールファイルパスを空にする
        pstrORGSetupFilePath = ""

        ' Dispatch on the first argument. The comparison is case-sensitive, so "/Install" falls to
        ' Case Else and ends with the error message.
        Select Case strCL(0)

            Case "/install"

                ' The setup arrays are sized before LoadSetupIni fills them. Later loops index
                ' them from 1 and stop at the first entry whose key field is empty.
                ReDim psttSetup.Files(MAXSETUPFILES)
                ReDim psttSetup.Regs(MAXSETUPFILES)
                ReDim psttSetup.RemoveRegs(MAXSETUPFILES)
                ReDim psttSetup.MenuItem(MAXSETUPFILES)

                ' The ini name is always joined to the folder holding this exe, so it is treated
                ' as a name relative to that folder.
                pstrSetupIniFilename = strCL(1)

                ' A missing ini ends the program before anything else is read or shown.
                If (Not (pclsFS.CheckFile(My.Application.Info.DirectoryPath & "\" & pstrSetupIniFilename))) Then
                    strMsg = "　指定のインストール情報ファイルが見つかりませんでした。"
                    MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "インストールプログラム")
                    End
                End If

                ' pstrRunPath is the source folder for installed files. OkKey_Click builds each
                ' source path as pstrRunPath & "\" & name, so one trailing backslash is trimmed to
                ' avoid a doubled separator.
                pstrRunPath = My.Application.Info.DirectoryPath
                '最後に\が有れば除く
                If ("\" = Microsoft.VisualBasic.Right(pstrRunPath, 1)) Then
                    pstrRunPath = Microsoft.VisualBasic.Left(pstrRunPath, Len(pstrRunPath) - 1)
                End If

                ' LoadSetupIni fills psttSetup from the ini. A False result ends the program
                ' before any layout work.
                If (Not (LoadSetupIni())) Then
                    strMsg = "　指定のインストール情報ファイルの内容に誤りがあります。"
                    MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "インストールプログラム")
                    End
                End If

                'Setup.iniのMSG項目が空じゃない場合
                If (Not (psttSetup.Msg = "")) Then
                    ' A non-empty Msg from the ini is shown first as a Yes/No question. Answering
                    ' No closes the form and ends.
                    If (MsgBox(psttSetup.Msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "インストールの確認") = MsgBoxResult.No) Then
                        Me.Close()
                        End
                    End If
                End If

                'パネルの大きさを決める
                pobjMF.ControlMove(MainPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                          InstallPanel.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                          120)

                'ラベルコントロールの中身を作る
                MessageLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
                ' MessageLabel sits inside MainPanel with half a margin on every side.
                ' MainPanel_Resize repeats the same rule whenever MainPanel changes size later.
                pobjMF.ControlMove(MessageLabel, CInt(pclsCTL.FORMMARGIN / 2), CInt(pclsCTL.FORMMARGIN / 2), _
                                   CInt(MainPanel.ClientRectangle.Width - pclsCTL.FORMMARGIN), _
                                   CInt(MainPanel.ClientRectangle.Height - pclsCTL.FORMMARGIN))

                'インストール先フォルダの位置と内容を作る
                FolderGB.Text = "インストール先フォルダ(&A):"
                ' Controls are stacked top to bottom, each placed half a margin below the bottom
                ' of the previous one. -1 is passed for the dimensions this call does not set.
                pobjMF.ControlMove(FolderGB, MainPanel.Left, CInt(MainPanel.Top + MainPanel.Height + (pclsCTL.FORMMARGIN / 2)), MainPanel.Width, -1)
                FolderKey.Text = "フォルダの変更(&C)"
                ' DummyLabel is given the button text, and its Width is taken as the text width.
                ' FolderKey gets that width plus a full margin on each side.
                DummyLabel.Text = FolderKey.Text
                FolderKey.Width = CInt(DummyLabel.Width + (pclsCTL.FORMMARGIN * 2))
                pobjMF.ControlMove(FolderKey, CInt(FolderGB.ClientRectangle.Width - (FolderKey.Width + (pclsCTL.FORMMARGIN / 2))), _
                                             pclsCTL.FORMMARGIN, -1, pclsCTL.BUTTONHEIGHT)
                ' The group box ends half a margin below FolderKey. InstallFolder is centred
                ' vertically on FolderKey and stretched to one margin short of FolderKey's left
                ' edge.
                FolderGB.Height = CInt(FolderKey.Top + FolderKey.Height + (pclsCTL.FORMMARGIN / 2))
                pobjMF.ControlMove(InstallFolder, CInt(pclsCTL.FORMMARGIN / 2), _
                                                  CInt(((FolderKey.Height - InstallFolder.Height) / 2) + FolderKey.Top), _
                                                  FolderKey.Left - pclsCTL.FORMMARGIN, -1)

                '便利オプションパネルを非表示にする
                VALTEBEXOptPanel.Visible = False

                ' The three option check boxes are first laid out as if all are visible. The block
                ' after the ini checks moves them up when some are hidden.
                MenuOpt.Text = "スタートメニューに登録する(&M)"
                pobjMF.ControlMove(MenuOpt, FolderGB.Left, _
                                   CInt(FolderGB.Top + FolderGB.Height + (pclsCTL.FORMMARGIN / 2)), -1, -1)

                StartupOpt.Text = "スタートアップに登録する(&P)"
                pobjMF.ControlMove(StartupOpt, MenuOpt.Left, _
                                   CInt(MenuOpt.Top + MenuOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, -1)

                ShortcutOpt.Text = "デスクトップにショートカットアイコンを作成する(&I)"
                pobjMF.ControlMove(ShortcutOpt, StartupOpt.Left, _
                                   CInt(StartupOpt.Top + StartupOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, -1)

                'ボタンや他のパネルの位置を決める
                CancelKey.Text = "終了"
                ' Both install buttons start disabled. They are enabled only on the last lines of
                ' Load, after every check that may end the program.
                CancelKey.Enabled = False
                DummyLabel.Text = CancelKey.Text
                ' A button's width is its text width plus one margin, but never less than
                ' BUTTONWIDTH. With a short caption such as this one, the minimum usually decides.
                CancelKey.Width = CInt(DummyLabel.Width + pclsCTL.FORMMARGIN)
                If (CancelKey.Width < pclsCTL.BUTTONWIDTH) Then
                    CancelKey.Width = pclsCTL.BUTTONWIDTH
                End If
                ' CancelKey is right-aligned one margin from the panel edge, on the row below the
                ' last option.
                pobjMF.ControlMove(CancelKey, (InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCTL.FORMMARGIN)), _
                                              CInt(ShortcutOpt.Top + ShortcutOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, _
                                              pclsCTL.BUTTONHEIGHT)

                OkKey.Text = "インストール開始(&S)"
                OkKey.Enabled = False
                DummyLabel.Text = OkKey.Text
                OkKey.Width = CInt(DummyLabel.Width + pclsCTL.FORMMARGIN)
                If (OkKey.Width < pclsCTL.BUTTONWIDTH) Then
                    OkKey.Width = pclsCTL.BUTTONWIDTH
                End If
                ' OkKey sits half a margin to the left of CancelKey, on the same row.
                pobjMF.ControlMove(OkKey, CInt(CancelKey.Left - (OkKey.Width + (pclsCTL.FORMMARGIN / 2))), _
                                   CancelKey.Top, -1, pclsCTL.BUTTONHEIGHT)

                'フォームの大きさを決める
                Me.Height = CInt(OkKey.Top + OkKey.Height + pclsCTL.FORMMARGIN + (pclsCTL.FORMMARGIN / 2) + _
                            pobjMF.GetTitleHeight())
                'ok/cancelボタンを有効にする
                Me.AcceptButton = OkKey
                ' Together with the line above, this makes Enter trigger OkKey and Esc trigger
                ' CancelKey. Both still do nothing until they are enabled at the end of Load.
                Me.CancelButton = CancelKey
                'installパネルを有効にする
                InstallPanel.Visible = True

                '情報パネルの移動をここでやる
                pobjMF.ControlMove(InfoPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                   Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                   Me.ClientRectangle.Height - (pclsCTL.FORMMARGIN * 2))
                ' InfoPanel fills the form inside a margin, and InfoLabel is centred vertically in
                ' it. The same placement is done again after the option re-stacking, because the
                ' form height changes there.
                pobjMF.ControlMove(InfoLabel, CInt(pclsCTL.FORMMARGIN / 2), _
                                              CInt((InfoPanel.ClientRectangle.Height - InfoLabel.Height) / 2), _
                                              InfoPanel.ClientRectangle.Width - pclsCTL.FORMMARGIN, -1)
                InfoLabel.Text = "ファイルのコピー中..."

                '各種マスタ情報からコントロールのステータスを設定する
                'メニュー登録が無い場合
                If ("" = psttSetup.MenuItem(1).Title) Then
                    MenuOpt.Visible = False
                Else
                    '常にメニューに登録の場合
                    If (1 = psttSetup.MenuOpt) Then
                        MenuOpt.CheckState = System.Windows.Forms.CheckState.Checked
                        MenuOpt.Enabled = False
                    Else
                        pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
                        pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & psttSetup.AppKey

                        ' The subkey name is psttSetup.AppKey, the same name OkKey_Click writes
                        ' the option values under, so a reinstall offers the previous choices.
                        pclsREG.GetValue("MenuOpt", 1, psttSetup.MenuOpt)
                        ' Only 0 and 1 change the check box; any other stored value leaves the
                        ' designer's check state as it is.
                        Select Case psttSetup.MenuOpt
                            Case 0
                                MenuOpt.CheckState = System.Windows.Forms.CheckState.Unchecked
                            Case 1
                                MenuOpt.CheckState = System.Windows.Forms.CheckState.Checked
                        End Select
                    End If
                End If

                ' The startup and desktop options follow the same pattern without a forced mode.
                ' Each is hidden when the ini gives no shortcut info; otherwise it is preset from
                ' the earlier install's stored value.
                If ("" = psttSetup.StartupInfo) Then
                    StartupOpt.Visible = False
                Else
                    pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & psttSetup.AppKey

                    pclsREG.GetValue("StartupOpt", 1, psttSetup.StartupOpt)
                    Select Case psttSetup.StartupOpt
                        Case 0
                            StartupOpt.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Case 1
                            StartupOpt.CheckState = System.Windows.Forms.CheckState.Checked
                    End Select
                End If

                If ("" = psttSetup.ShortcutInfo) Then
                    ShortcutOpt.Visible = False
                Else
                    pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & psttSetup.AppKey
                    ' Only one specific AppTitle passes 1 as the default for the desktop-icon
                    ' option. Every other app passes 0, so the box starts unchecked unless an
                    ' earlier install stored 1.
                    Select Case psttSetup.AppTitle
                        Case "秀丸アマゾンサーチ"
                            '秀丸アマゾンサーチはデフォルトがアイコンの作成
                            pclsREG.GetValue("ShortcutIconOpt", 1, psttSetup.ShortcutIconOpt)
                        Case Else
                            '秀丸アマゾンサーチで無い場合はデフォルトがアイコンを作成しない
                            pclsREG.GetValue("ShortcutIconOpt", 0, psttSetup.ShortcutIconOpt)
                    End Select
                    Select Case psttSetup.ShortcutIconOpt
                        Case 0
                            ShortcutOpt.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Case 1
                            ShortcutOpt.CheckState = System.Windows.Forms.CheckState.Checked
                    End Select
                End If

                'オプションコントロールの表示状態をみて、ボタンの位置を再調整
                If (MenuOpt.Visible = True) Then
                    ' Re-stacks the visible options directly under FolderGB and moves CancelKey
                    ' under the last visible one. For example, with the menu option hidden and the
                    ' other two shown, StartupOpt moves up to FolderGB's bottom, ShortcutOpt
                    ' follows it, and CancelKey follows ShortcutOpt. When all three are visible,
                    ' the first layout is already right and the code jumps to MainWin_Load_0.
                    If (StartupOpt.Visible = True) Then
                        If (ShortcutOpt.Visible = True) Then
                            GoTo MainWin_Load_0
                        Else
                            pobjMF.ControlMove(CancelKey, (InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCTL.FORMMARGIN)), _
                                       CInt(StartupOpt.Top + StartupOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, _
                                       pclsCTL.BUTTONHEIGHT)
                        End If
                    Else
                        If (ShortcutOpt.Visible = True) Then
                            pobjMF.ControlMove(ShortcutOpt, MenuOpt.Left, _
                                               CInt(MenuOpt.Top + MenuOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, -1)
                            pobjMF.ControlMove(CancelKey, (InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCTL.FORMMARGIN)), _
                                               CInt(ShortcutOpt.Top + ShortcutOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, _
                                               pclsCTL.BUTTONHEIGHT)
                        Else
                            pobjMF.ControlMove(CancelKey, (InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCTL.FORMMARGIN)), _
                                               CInt(MenuOpt.Top + MenuOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, _
                                               pclsCTL.BUTTONHEIGHT)
                        End If
                    End If
                Else
                    ' With the menu option hidden, the first visible option takes the menu
                    ' option's place directly under FolderGB. With all three hidden, CancelKey
                    ' goes there itself.
                    If (StartupOpt.Visible = True) Then
                        If (ShortcutOpt.Visible = True) Then
                            pobjMF.ControlMove(StartupOpt, FolderGB.Left, _
                                               CInt(FolderGB.Top + FolderGB.Height + (pclsCTL.FORMMARGIN / 2)), -1, -1)
                            pobjMF.ControlMove(ShortcutOpt, StartupOpt.Left, _
                                               CInt(StartupOpt.Top + StartupOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, -1)
                            pobjMF.ControlMove(CancelKey, (InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCTL.FORMMARGIN)), _
                                               CInt(ShortcutOpt.Top + ShortcutOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, _
                                               pclsCTL.BUTTONHEIGHT)
                        Else
                            pobjMF.ControlMove(StartupOpt, FolderGB.Left, _
                                               CInt(FolderGB.Top + FolderGB.Height + (pclsCTL.FORMMARGIN / 2)), -1, -1)
                            pobjMF.ControlMove(CancelKey, (InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCTL.FORMMARGIN)), _
                                               CInt(StartupOpt.Top + StartupOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, _
                                               pclsCTL.BUTTONHEIGHT)
                        End If
                    Else
                        If (ShortcutOpt.Visible = True) Then
                            pobjMF.ControlMove(ShortcutOpt, FolderGB.Left, _
                                               CInt(FolderGB.Top + FolderGB.Height + (pclsCTL.FORMMARGIN / 2)), -1, -1)
                            pobjMF.ControlMove(CancelKey, (InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCTL.FORMMARGIN)), _
                                               CInt(ShortcutOpt.Top + ShortcutOpt.Height + (pclsCTL.FORMMARGIN / 2)), -1, _
                                               pclsCTL.BUTTONHEIGHT)
                        Else
                            pobjMF.ControlMove(CancelKey, (InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCTL.FORMMARGIN)), _
                                               CInt(FolderGB.Top + FolderGB.Height + (pclsCTL.FORMMARGIN / 2)), -1, _
                                               pclsCTL.BUTTONHEIGHT)
                        End If
                    End If
                End If
' All layout cases meet here. OkKey follows CancelKey's new row, and the form and InfoPanel are
' resized from there.
MainWin_Load_0:

                ' The form height becomes OkKey's bottom plus one and a half margins plus the
                ' title-bar height.
                pobjMF.ControlMove(OkKey, CInt(CancelKey.Left - (OkKey.Width + (pclsCTL.FORMMARGIN / 2))), _
                                           CancelKey.Top, -1, pclsCTL.BUTTONHEIGHT)
                'フォームの大きさを決める
                Me.Height = CInt(OkKey.Top + OkKey.Height + pclsCTL.FORMMARGIN + (pclsCTL.FORMMARGIN / 2) + _
                            pobjMF.GetTitleHeight())
                'infomationパネルの大きさを更に調整する
                pobjMF.ControlMove(InfoPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                   Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                   Me.ClientRectangle.Height - (pclsCTL.FORMMARGIN * 2))
                pobjMF.ControlMove(InfoLabel, CInt(pclsCTL.FORMMARGIN / 2), _
                                              CInt((InfoPanel.ClientRectangle.Height - InfoLabel.Height) / 2), _
                                              InfoPanel.ClientRectangle.Width - pclsCTL.FORMMARGIN, -1)

                ' ConvMacro expands the ini's install path. The result is only a default, which
                ' the user can replace with FolderKey before installing.
                InstallFolder.Text = ConvMacro(psttSetup.InstallPath)
                Me.Text = psttSetup.AppTitle & " インストール"

                ' The intro text names the app from the ini and points to the two buttons by their
                ' captions, so caption changes should be mirrored here.
                strTemp = "　" & psttSetup.AppTitle & " のインストールを開始します。" & vbNewLine
                strTemp = strTemp & "　インストール先のフォルダを変更する場合は、"
                strTemp = strTemp & "「フォルダの変更」ボタンを押して、インストール先フォルダ"
                strTemp = strTemp & "を変更してください。" & vbNewLine & vbNewLine
                strTemp = strTemp & "　「インストール開始」ボタンを押すとインストールを開始します。" & vbNewLine
                strTemp = strTemp & "　「終了」ボタンを押すとインストールを中断します。" & vbNewLine
                MessageLabel.Text = strTemp

                'アドインならまず秀丸エディタを終了させる
                If (True = psttSetup.AddinFlg) Then
                    ' For add-ins, CheckHidemaru must succeed before installing; a False result
                    ' means the user declined to close the programs it looks for. The form then
                    ' shows a closing message, disables all inputs and ends.
                    If (False = CheckHidemaru(0)) Then
                        pobjMF.ControlMove(MainPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                          Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                          Me.ClientRectangle.Height - (pclsCTL.FORMMARGIN * 2))
                        ' MainPanel is stretched over the client area and the label is centred, so
                        ' only the closing message is visible while End follows.
                        MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                        MessageLabel.Text = "インストールの終了処理を行っています。"
                        InstallFolder.Enabled = False
                        FolderKey.Enabled = False
                        OkKey.Enabled = False
                        CancelKey.Enabled = False
                        Me.Close()
                        End
                    End If
                    ' One add-in title also needs CheckRunApp in install mode. The branch for the
                    ' other title is empty, so that add-in gets no check beyond CheckHidemaru.
                    If ("秀丸アドレス帳シンクロナイザ" = psttSetup.AppTitle) Then
                        If (False = CheckRunApp(0, psttSetup.AppTitle, psttSetup.SetupFilename)) Then
                            pobjMF.ControlMove(MainPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                              Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                              Me.ClientRectangle.Height - (pclsCTL.FORMMARGIN * 2))
                            MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                            MessageLabel.Text = "インストールの終了処理を行っています。"
                            InstallFolder.Enabled = False
                            FolderKey.Enabled = False
                            OkKey.Enabled = False
                            CancelKey.Enabled = False
                            Me.Close()
                            End
                        End If
                    ElseIf ("Hidemarnet Explorer with FTPS" = psttSetup.AppTitle) Then
                    End If
                Else
                    ' Non-add-in apps go through CheckRunApp with mode 0. False ends the program
                    ' the same way as the add-in checks.
                    If (False = CheckRunApp(0, psttSetup.AppTitle, psttSetup.SetupFilename)) Then
                        pobjMF.ControlMove(MainPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                          Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                          Me.ClientRectangle.Height - (pclsCTL.FORMMARGIN * 2))
                        MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                        MessageLabel.Text = "インストールの終了処理を行っています。"
                        InstallFolder.Enabled = False
                        FolderKey.Enabled = False
                        OkKey.Enabled = False
                        CancelKey.Enabled = False
                        Me.Close()
                        End
                    End If
                End If

                '旧バージョンがインストールされている場合の確認
                Select Case psttSetup.AppTitle
                    ' For these two titles, VB6InstallFlg (already set when this runs) triggers a
                    ' warning whose default button is No. Answering No shows a short notice and
                    ' ends the install.
                    Case "秀丸パブリッシャー"
                        If (True = psttSetup.VB6InstallFlg) Then
                            strMsg = "　VB版秀丸パブリッシャーがインストールされている可能性があります。" & vbNewLine
                            strMsg = strMsg & "　64bit版秀丸パブリッシャーをインストールすると、VB版秀丸パブリッシャーは動作しなくなります。" & vbNewLine
                            strMsg = strMsg & "　64bit版秀丸パブリッシャーのインストールを強行すると、VB版秀丸パブリッシャーの"
                            strMsg = strMsg & "アンインストールは正常に行えなくなります。" & vbNewLine & vbNewLine
                            strMsg = strMsg & "　64bit版秀丸パブリッシャーのインストールを行ってもよろしいですか？" & vbNewLine

                            ' DefaultButton2 makes Enter answer No, so the install continues only
                            ' after an explicit Yes.
                            If (MsgBoxResult.No = MsgBox(strMsg, MsgBoxStyle.Question Or _
                                                        MsgBoxStyle.YesNo Or _
                                                        MsgBoxStyle.DefaultButton2, _
                                                        My.Application.Info.Title)) Then
                                strMsg = "　64bit版秀丸パブリッシャーのインストール処理を中断します。"
                                MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, _
                                       My.Application.Info.Title)
                                Me.Close()
                                End
                            End If
                        End If
                    Case "Hidemarnet Explorer with FTPS"
                        If (True = psttSetup.VB6InstallFlg) Then
                            strMsg = "　VB版Hidemarnet Explorerがインストールされている可能性があります。" & vbNewLine
                            strMsg = strMsg & "　Hidemarnet Explorer with FTPSをインストールすると、VB版Hidemarnet Explorerは動作しなくなります。" & vbNewLine
                            strMsg = strMsg & "　また、Hidemarnet Explorer with FTPSのインストールを行うと、VB版Hidemarnet Explorerの"
                            strMsg = strMsg & "アンインストールは正常に行えなくなります。" & vbNewLine & vbNewLine
                            strMsg = strMsg & "　Hidemarnet Explorer with FTPSのインストールを行ってもよろしいですか？" & vbNewLine

                            If (MsgBoxResult.No = MsgBox(strMsg, MsgBoxStyle.Question Or _
                                                        MsgBoxStyle.YesNo Or _
                                                        MsgBoxStyle.DefaultButton2, _
                                                        My.Application.Info.Title)) Then
                                strMsg = "　Hidemarnet Explorer with FTPSのインストール処理を中断します。"
                                MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, _
                                       My.Application.Info.Title)
                                Me.Close()
                                End
                            End If
                        End If
                End Select

            ' Uninstall mode lays out SubPanel, MessageLabel2, OkKey2 and CancelKey2 with the same
            ' margin rules as the install panel. It then locates and reads the uninstall log named
            ' on the command line.
            Case "/uninstall"
                pobjMF.ControlMove(SubPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                          Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                          120)
                MessageLabel2.BorderStyle = System.Windows.Forms.BorderStyle.None
                pobjMF.ControlMove(MessageLabel2, CInt(pclsCTL.FORMMARGIN / 2), CInt(pclsCTL.FORMMARGIN / 2), _
                                   CInt(SubPanel.ClientRectangle.Width - pclsCTL.FORMMARGIN), _
                                   CInt(SubPanel.ClientRectangle.Height - pclsCTL.FORMMARGIN))

                CancelKey2.Text = "キャンセル"
                DummyLabel.Text = CancelKey2.Text
                CancelKey2.Width = CInt(DummyLabel.Width + pclsCTL.FORMMARGIN)
                If (CancelKey2.Width < pclsCTL.BUTTONWIDTH) Then
                    CancelKey2.Width = pclsCTL.BUTTONWIDTH
                End If
                ' CancelKey2 is right-aligned under SubPanel, and OkKey2 goes half a margin to its
                ' left. The form height is then taken from OkKey2's bottom, as in install mode.
                pobjMF.ControlMove(CancelKey2, Me.ClientRectangle.Width - (CancelKey2.Width + pclsCTL.FORMMARGIN), _
                                   CInt(SubPanel.Top + SubPanel.Height + (pclsCTL.FORMMARGIN / 2)), -1, _
                                   pclsCTL.BUTTONHEIGHT)

                OkKey2.Text = "アンインストールの実行(&U)"
                DummyLabel.Text = OkKey2.Text
                OkKey2.Width = CInt(DummyLabel.Width + pclsCTL.FORMMARGIN)
                If (OkKey2.Width < pclsCTL.BUTTONWIDTH) Then
                    OkKey2.Width = pclsCTL.BUTTONWIDTH
                End If
                pobjMF.ControlMove(OkKey2, CInt(CancelKey2.Left - (OkKey2.Width + (pclsCTL.FORMMARGIN / 2))), _
                                   CancelKey2.Top, -1, pclsCTL.BUTTONHEIGHT)
                'フォームの大きさを決める
                Me.Height = CInt(OkKey2.Top + OkKey2.Height + pclsCTL.FORMMARGIN + (pclsCTL.FORMMARGIN / 2) + _
                            pobjMF.GetTitleHeight())
                'ok2/cancel2ボタンを有効にする
                Me.AcceptButton = OkKey2
                Me.CancelButton = CancelKey2

                'infomationパネルの大きさを更に調整する
                UnInstallPanel.Visible = True
                InstallPanel.Visible = False
                InfoPanel.Visible = False
                pobjMF.ControlMove(InfoPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                   Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                   Me.ClientRectangle.Height - (pclsCTL.FORMMARGIN * 2))
                pobjMF.ControlMove(InfoLabel, CInt(pclsCTL.FORMMARGIN / 2), _
                                              CInt((InfoPanel.ClientRectangle.Height - InfoLabel.Height) / 2), _
                                              InfoPanel.ClientRectangle.Width - pclsCTL.FORMMARGIN, -1)

                ReDim psttSetup.Files(MAXSETUPFILES)
                ReDim psttSetup.Regs(MAXSETUPFILES)
                ReDim psttSetup.RemoveRegs(MAXSETUPFILES)

                ' The run path is trimmed the same way as in install mode, because a bare log name
                ' below is joined to it.
                pstrRunPath = My.Application.Info.DirectoryPath
                '最後に\が有れば除く
                If ("\" = Microsoft.VisualBasic.Right(pstrRunPath, 1)) Then
                    pstrRunPath = Microsoft.VisualBasic.Left(pstrRunPath, Len(pstrRunPath) - 1)
                End If

                ' Argument layout: with /h, the log is argument 2 and the original setup path
                ' argument 3; without /h they are arguments 1 and 2. A name with no ":\" that does
                ' not start with \ or / is looked up beside this exe. The /u mode produces exactly
                ' these layouts; for example, "/u /h C:\App\setup.log" becomes "/uninstall /h
                ' C:\App\setup.log <path of the exe that ran /u>".
                If (LCase(strCL(1)) = "/h") Then
                    '第2引数が/hの場合(秀丸のアドインからの呼び出し)

                    psttSetup.AddinFlg = True

                    '第3引数をアンインストール情報ファイルとする
                    If (0 = InStr(1, strCL(2), ":\")) And Not (strCL(2) Like "[\/]*") Then
                        '絶対パス指定では無くファイル名のみならこのディレクトリに有りと解釈
                        pstrSetupLogFilename = pstrRunPath & "\" & strCL(2)
                    Else
                        '絶対パスを指定していた場合はそれを採用
                        pstrSetupLogFilename = strCL(2)
                    End If

                    '第4引数があればそれをuninstall起動用インストールファイルパスの変数に格納
                    pstrORGSetupFilePath = strCL(3)
                Else
                    '第2引数が/hでは無い場合(通常のコマンドライン起動)

                    psttSetup.AddinFlg = False

                    '第2引数をアンインストール情報ファイルとする
                    If (0 = InStr(1, strCL(1), ":\")) And Not (strCL(1) Like "[\/]*") Then
                        '絶対パス指定では無くファイル名のみならこのディレクトリに有りと解釈
                        pstrSetupLogFilename = pstrRunPath & "\" & strCL(1)
                    Else
                        '絶対パスを指定していた場合はそれを採用
                        pstrSetupLogFilename = strCL(1)
                    End If

                    '第3引数があればそれをuninstall起動用インストールファイルパスの変数に格納
                    pstrORGSetupFilePath = strCL(2)
                End If

                ' A missing log ends the program. Before ending, the user may let
                ' DeleteUninstallReg remove the registry entry, so an entry whose log is gone can
                ' still be cleared.
                If (Not (pclsFS.CheckFile(pstrSetupLogFilename))) Then
                    strMsg = "　指定のアンインストール情報ファイルが見つかりませんでした。"
                    MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "インストールプログラム")
                    strMsg = "　アンインストール情報を削除しますか？"
                    ' The same offer is made for an empty or single-line log below, because in all
                    ' three cases nothing can be undone from the log.
                    If (MsgBoxResult.Yes = MsgBox(strMsg, MsgBoxStyle.Question Or _
                                                 MsgBoxStyle.YesNo, "インストールプログラム")) Then
                        DeleteUninstallReg()
                        strMsg = "　アンインストール情報を削除しました。"
                        MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "インストールプログラム")
                    End If
                    End
                End If

                intPos = 0
                ' InstallPath is the log's folder. Slashes count as separators only while finding
                ' the last one; for example, C:\App\setup.log gives C:\App. OkKey2_Click compares
                ' this with each user's stored path and deletes the folder when it ends up empty.
                intPos = InStrRev(Replace(pstrSetupLogFilename, "/", "\"), "\")
                psttSetup.InstallPath = Mid(pstrSetupLogFilename, 1, intPos - 1)

                ' The log is read as Shift-JIS, the same encoding the install and rollback paths
                ' use.
                strTemp = pclsFS.TextFileReadAll(pstrSetupLogFilename, FSCls.FILEENCODETYPE.SHIFTJIS)
                If (0 = Len(strTemp)) Then
                    strMsg = "　指定のアンインストール情報ファイルが読み込めませんでした。"
                    MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "インストールプログラム")
                    strMsg = "　アンインストール情報を削除しますか？"
                    If (MsgBoxResult.Yes = MsgBox(strMsg, MsgBoxStyle.Question Or _
                                                 MsgBoxStyle.YesNo, "インストールプログラム")) Then
                        DeleteUninstallReg()
                        strMsg = "　アンインストール情報を削除しました。"
                        MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "インストールプログラム")
                    End If
                    End
                End If
                strFileInfo = Split(strTemp, vbNewLine)
                intRead = UBound(strFileInfo)
                ' Text without any line break splits into one piece (UBound 0) and counts as
                ' unreadable, just like empty text.
                If (0 = intRead) Then
                    strMsg = "　指定のアンインストール情報ファイルが読み込めませんでした。"
                    MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "インストールプログラム")
                    strMsg = "　アンインストール情報を削除しますか？"
                    If (MsgBoxResult.Yes = MsgBox(strMsg, MsgBoxStyle.Question Or _
                                                 MsgBoxStyle.YesNo, "インストールプログラム")) Then
                        DeleteUninstallReg()
                        strMsg = "　アンインストール情報を削除しました。"
                        MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "インストールプログラム")
                    End If
                    End
                End If

                ' Scans from the end for the APPTITLE line, which is the last line OkKey_Click
                ' logs, so it is met first. Starting at UBound - 1 skips the final split piece,
                ' which is the empty remainder when the log ends with a line break.
                For intI = (intRead - 1) To 0 Step -1
                    strOneFile = Nothing
                    strOneFile = Split(strFileInfo(intI), ",")
                    ' Lines without a comma split into one element and are skipped.
                    If Not (UBound(strOneFile) = 0) Then
                        If ("APPTITLE" = UCase(strOneFile(0))) Then
                            psttSetup.AppTitle = strOneFile(1)
                            strMsg = ""
                            strMsg = strMsg & psttSetup.AppTitle & " のアンインストール処理を行います。" & vbNewLine & vbNewLine
                            strMsg = strMsg & "　アンインストール後もインストール先フォルダにいくつかのファイルが残る場合があります。" & vbNewLine
                            strMsg = strMsg & "　残しておいても影響の無いものですが、気になるようでしたら手作業にて削除してください。" & vbNewLine
                            MessageLabel2.Text = strMsg
                            ' Field 2 is the setup file name. AppKey is that name without its
                            ' extension (for example, "app.exe" gives "app"), or the whole name
                            ' when there is no dot. This is the same key OkKey_Click used for the
                            ' Uninstall subkey.
                            psttSetup.SetupFilename = strOneFile(2)
                            intPos = InStrRev(psttSetup.SetupFilename, ".")
                            If (0 = intPos) Then
                                psttSetup.AppKey = psttSetup.SetupFilename
                            Else
                                psttSetup.AppKey = Mid(psttSetup.SetupFilename, 1, intPos - 1)
                            End If
                            Exit For
                        End If
                    End If
                Next
                Me.Text = psttSetup.AppTitle & " アンインストール"

                ' Add-ins first go through CheckHidemaru with mode 1; one add-in title also needs
                ' CheckRunApp. Other apps go through CheckRunApp with mode 1. A False result ends
                ' the program before anything is deleted.
                If (psttSetup.AddinFlg = True) Then
                    '全てのアドインは秀丸エディタの実行中にインストールもアンインストールも行われる可能性がある
                    'それをここでチェックして秀丸エディタが起動中であればアンインストールを中止する
                    If (False = CheckHidemaru(1)) Then
                        MessageLabel2.TextAlign = ContentAlignment.MiddleCenter
                        MessageLabel2.Text = "アンインストールの終了処理を行っています。"
                        OkKey2.Enabled = False
                        CancelKey2.Enabled = False
                        Me.Close()
                        End
                    End If
                    If ("秀丸アドレス帳シンクロナイザ" = psttSetup.AppTitle) Then
                        If (False = CheckRunApp(1, psttSetup.AppTitle, psttSetup.SetupFilename)) Then
                            pobjMF.ControlMove(MainPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                              Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                              Me.ClientRectangle.Height - (pclsCTL.FORMMARGIN * 2))
                            MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                            MessageLabel.Text = "アンインストールの終了処理を行っています。"
                            InstallFolder.Enabled = False
                            FolderKey.Enabled = False
                            OkKey.Enabled = False
                            CancelKey.Enabled = False
                            Me.Close()
                            End
                        End If
                    ElseIf ("Hidemarnet Explorer with FTPS" = psttSetup.AppTitle) Then
                    End If
                Else
                    'アドイン以外のアプリケーションは実行中にはアンインストールを行わない
                    If (False = CheckRunApp(1, psttSetup.AppTitle, psttSetup.SetupFilename)) Then
                        pobjMF.ControlMove(MainPanel, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, _
                                          Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), _
                                          Me.ClientRectangle.Height - (pclsCTL.FORMMARGIN * 2))
                        MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                        MessageLabel.Text = "アンインストールの終了処理を行っています。"
                        InstallFolder.Enabled = False
                        FolderKey.Enabled = False
                        OkKey.Enabled = False
                        CancelKey.Enabled = False
                        Me.Close()
                        End
                    End If
                End If

            ' Mode with no window. It registers the assembly named by argument 1 for COM with
            ' SetCodeBase and reports the outcome in asmreg.log as "TRUE:" or "FALSE:" plus the
            ' failed stage. EndSetup and OkKey2_Click run this exe in this mode and then poll for
            ' that file.
            Case "/asmreg"
                'このモードではフォームを表示しないのでasmreg.logを作り結果を書き込む
                Dim strRet As String
                Dim strCL1 As String
                Dim objAsm As System.Reflection.Assembly
                Dim objRS As System.Runtime.InteropServices.RegistrationServices

                strRet = ""
                strCL1 = strCL(1)
                objAsm = Nothing
                objRS = New System.Runtime.InteropServices.RegistrationServices()
                ' GetTempPath(True) is the same call that set pstrTempFolder, so the log lands
                ' where the pollers look. An old log is removed first so it cannot be mistaken for
                ' this run's result.
                strRet = pobjMF.GetTempPath(True) & "\asmreg.log"
                If (True = pclsFS.CheckFile(strRet)) Then
                    pclsFS.DeleteFile(strRet, FSCls.FILEDELETEMODE.NoMessage)
                End If

                ' Each failed stage writes its own reason (missing argument, missing file, load
                ' failure, registration failure) before End, so the log tells which stage failed.
                If ("" = strCL1) Then
                    pclsFS.TextFileWrite(strRet, "FALSE:NOT CCLINE(1)", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                    End
                End If
                If (Not (pclsFS.CheckFile(strCL1))) Then
                    pclsFS.TextFileWrite(strRet, "FALSE:NOT ASMFILE", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                    End
                End If
                ' LoadFile takes the absolute path given on the command line. The file's existence
                ' was checked just above.
                objAsm = System.Reflection.Assembly.LoadFile(strCL1)
                If (Nothing Is objAsm) Then
                    pclsFS.TextFileWrite(strRet, "FALSE:NOT ASMLOAD", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                ' RegisterAssembly returns False when the assembly has no types to register, which
                ' is reported as NOT REG.
                If (False = objRS.RegisterAssembly(objAsm, System.Runtime.InteropServices.AssemblyRegistrationFlags.SetCodeBase)) Then
                    pclsFS.TextFileWrite(strRet, "FALSE:NOT REG", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                ' Success is written only after registration, so a "TRUE:" log means every stage
                ' passed.
                pclsFS.TextFileWrite(strRet, "TRUE:", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                End

            ' Mirror of /asmreg that calls UnregisterAssembly instead. It writes the same
            ' asmreg.log name, which EndSetup and OkKey2_Click poll for and then delete.
            Case "/unasmreg"
                'このモードではフォームを表示しないのでasmreg.logを作り結果を書き込む
                Dim strRet As String
                Dim strCL1 As String
                Dim objAsm As System.Reflection.Assembly
                Dim objRS As System.Runtime.InteropServices.RegistrationServices

                strRet = ""
                strCL1 = strCL(1)
                objAsm = Nothing
                objRS = New System.Runtime.InteropServices.RegistrationServices()
                strRet = pobjMF.GetTempPath(True) & "\asmreg.log"
                If (True = pclsFS.CheckFile(strRet)) Then
                    pclsFS.DeleteFile(strRet, FSCls.FILEDELETEMODE.NoMessage)
                End If

                If ("" = strCL1) Then
                    pclsFS.TextFileWrite(strRet, "FALSE:NOT CCLINE(1)", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                    End
                End If
                If (Not (pclsFS.CheckFile(strCL1))) Then
                    pclsFS.TextFileWrite(strRet, "FALSE:NOT ASMFILE", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                    End
                End If
                objAsm = System.Reflection.Assembly.LoadFile(strCL1)
                If (Nothing Is objAsm) Then
                    pclsFS.TextFileWrite(strRet, "FALSE:NOT ASMLOAD", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                ' The failure text NOT REG is shared with /asmreg, so the log alone does not say
                ' which direction ran.
                If (False = objRS.UnregisterAssembly(objAsm)) Then
                    pclsFS.TextFileWrite(strRet, "FALSE:NOT REG", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                pclsFS.TextFileWrite(strRet, "TRUE:", True, FSCls.FILEENCODETYPE.SHIFTJIS)
                End

            ' Mode started by UninstallString. It copies this program's files into the temp folder
            ' and starts that copy in /uninstall mode, then ends. The uninstall therefore runs
            ' from a copy outside the install folder, and the installed exe can be deleted.
            Case "/u"
                '自分自身をテンポラリにコピーしてそこで実行
                Dim strMyPath As String
                Dim bolCopyFlg As Boolean
                Dim strNewCL As String

                strMyPath = ""
                intI = 0
                bolCopyFlg = False
                ' strMyPath is the full path of the exe running now, normally the installed copy.
                ' It is appended to the new command line, where the /uninstall run stores it as
                ' pstrORGSetupFilePath.
                strMyPath = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileName)

                pstrRunPath = My.Application.Info.DirectoryPath
                ' CopyMyFiles is called up to 100 times, stopping as soon as the exe file is
                ' present in pstrTempFolder.
                For intI = 0 To 99
                    CopyMyFiles(pstrRunPath, pstrTempFolder)
                    If (True = pclsFS.CheckFile(pstrTempFolder & "\" & pstrMyFilename)) Then
                        bolCopyFlg = True
                        Exit For
                    End If
                Next intI

                '実行する為のコマンドラインを作る
                strNewCL = ""
                ' The command line is built only when the copy appeared. Otherwise strNewCL stays
                ' empty for the launch below.
                If (True = bolCopyFlg) Then
                    intI = 0
                    ' Copies strCL until the first empty slot. Slot 0 becomes /uninstall, and any
                    ' argument containing a backslash is wrapped in quotes. The loop always stops,
                    ' because slots 9 and 10 are never filled.
                    Do
                        If ("" = strCL(intI)) Then
                            Exit Do
                        End If
                        If (0 = intI) Then
                            strCL(intI) = "/uninstall"
                        End If
                        If (0 <> InStr(1, strCL(intI), "\")) Then
                            strCL(intI) = """" & strCL(intI) & """"
                        End If
                        strNewCL = strNewCL & strCL(intI) & " "
                        intI = intI + 1
                    Loop
                    ' Each argument already ends with a space, so two spaces precede the quoted
                    ' exe path. For example, args /u /h C:\App\setup.log run from C:\App\setup.exe
                    ' give /uninstall /h "C:\App\setup.log"  "C:\App\setup.exe".
                    strNewCL = strNewCL & " """ & strMyPath & """"
                End If

                '自分自身をテンポラリにコピーして実行
                pobjMF.ShellEx(pstrTempFolder & "\" & pstrMyFilename, strNewCL, MyFunction.SHEX.shexWSNormal, False, 0)
                End

            ' /swcode takes the application title as argument 1. Without it, a failure message
            ' with repair advice is shown.
            Case "/swcode"
                '/swcode アプリケーション名
                If ("" = strCL(1)) Then
                    strMsg = ""
                    strMsg = "　レジストリ情報の修復はできませんでした。" & vbNewLine
                    strMsg = strMsg & "　一旦アンインストールした後に再インストールを行ってください。" & vbNewLine
                    strMsg = strMsg & "　それでも正常化しない場合はご連絡ください。"
                    MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "インストールプログラム")
                    End
                End If

                ' SetSWCode is the same call OkKey_Click makes at the end of a successful install.
                SetSWCode(strCL(1))

                strMsg = ""
                strMsg = "　レジストリ情報の修復が正常に完了しました。"
                MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "インストールプログラム")
                End

            ' /swsave needs both argument 1 and argument 2 to be non-empty. It ends silently when
            ' either is missing.
            Case "/swsave"
                '/swsave ユーザーID パスワード
                If ("" = strCL(1)) Then
                    End
                End If
                If ("" = strCL(2)) Then
                    End
                End If
                SaveSWPass(strCL(1), strCL(2))
                End

            ' /startup and /unstartup pass mode 0 and mode 1 to StartupFunction with argument 1
            ' unchanged, and end silently when that argument is missing.
            Case "/startup"
                '/startup アプリケーション情報
                If ("" = strCL(1)) Then
                    End
                End If
                StartupFunction(0, strCL(1))
                End

            Case "/unstartup"
                If ("" = strCL(1)) Then
                    End
                End If
                StartupFunction(1, strCL(1))
                End

            ' Any other first argument ends with an error message, before help texts or buttons
            ' are set.
            Case Else
                strMsg = ""
                strMsg = strMsg & "　処理不可能なコマンドラインパラメータが指定されています。"
                MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "インストールプログラム")
                End
        End Select

        'ヘルプテキスト関連
        strHelpText = ""
        ' Only install and uninstall reach this point. The texts are stored per control in
        ' HLPCtrl, where RequestPopupHelp looks them up.
        With HLPCtrl
            '各種コントロールのヘルプを設定
            strHelpText = "インストールするフォルダを指定します。"
            .SetHelpString(InstallFolder, strHelpText)
            strHelpText = "インストール先フォルダを選択するダイアログが表示されます。"
            .SetHelpString(FolderKey, strHelpText)
            strHelpText = "印刷テンプレートを保存するフォルダを指定します。"
            .SetHelpString(TemplateFolder, strHelpText)
            strHelpText = "印刷テンプレートを保存するフォルダを選択するダイアログが表示されます。"
            .SetHelpString(FolderKey2, strHelpText)

            strHelpText = "このオプションをチェックすると、ウィンドウズのスタートメニューに"
            strHelpText = strHelpText & "アプリケーションのショートカットが登録されます。"
            .SetHelpString(MenuOpt, strHelpText)
            strHelpText = "このオプションをチェックすると、ウィンドウズのスタートアップに"
            strHelpText = strHelpText & "アプリケーションのショートカットが登録され、"
            strHelpText = strHelpText & "ウィンドウズ起動時に自動的にアプリケーションが実行されます。"
            .SetHelpString(StartupOpt, strHelpText)
            strHelpText = "このオプションをチェックすると、デスクトップにアプリケーションの"
            strHelpText = strHelpText & "ショートカットアイコンが作成されます。"
            .SetHelpString(ShortcutOpt, strHelpText)

        End With

        '64bitOSの場合は32bit版の登録ツールを用意する
        pstrAsmReg32Path = pstrTempFolder & "\" & ASMREG32NAME
        ' The 32-bit tool path is always set, so FormClosed always has a path to delete. The file
        ' itself is made only on 64-bit systems, and the uninstall and rollback code run it only
        ' when pbolX64Flg is True.
        If (True = pbolX64Flg) Then
            MakeRegTool(pstrAsmReg32Path)
        End If

        '無事に最後まで来ればボタンを有効にする
        CancelKey.Enabled = True
        ' Reached only when every check passed, so the buttons become usable as the last step of a
        ' successful Load.
        OkKey.Enabled = True

        Exit Sub

' Reached only through On Error; the Exit Sub above keeps the normal path out of it.
MainWin_Load_Error:
        strMsg = ""
        strMsg = strMsg & "　インストールプログラムでエラーが発生しました。"
        MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "インストールプログラム")
        End

    End Sub

    ''' <summary>
    ''' Popup-help handler. It looks up the text HLPCtrl holds for the sender and shows it next to
    ''' that control. It then marks the event handled so no further help processing runs. Controls
    ''' without a text leave the event unhandled.
    ''' </summary>
    Private Sub RequestPopupHelp(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)

        Dim strText As String

        ' Controls that were never given a text return an empty string here, which skips the
        ' popup.
        strText = HLPCtrl.GetHelpString(sender)
        If (Not (strText = "")) Then
            pobjMF.ShowPopupHelp(sender, strText)
            hlpevent.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Deletes the listed setup files and the ini from the folder this exe runs from; it serves
    ''' EndSetup mode 0. The list is read from index 1 and stops at the first empty name. On Error
    ''' Resume Next makes every failure silent.
    ''' </summary>
    Private Sub DeleteSetupFiles()
        On Error Resume Next

        Dim intI As Integer
        Dim strIN As String
        Dim strF As String
        Dim bytONOFF As Byte

        strIN = ""
        strF = ""

        ' strIN is treated as a folder: each file name is appended to it after a backslash.
        strIN = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath)

        'ファイル情報
        For intI = 1 To MAXSETUPFILES
            ' An empty Filename marks the end of the list, as in OkKey_Click's size check.
            If ("" = psttSetup.Files(intI).Filename) Then
                Exit For
            End If
            strF = strIN & "\" & psttSetup.Files(intI).Filename
            ' bytONOFF runs from 0 to 2, giving three attempts per file. It stops as soon as the
            ' file is gone or was never there, and calls DoEvents between attempts.
            For bytONOFF = 0 To 2
                If (pclsFS.CheckFile(strF)) Then
                    pobjMF.FileDelete(strF, MyFunction.FILEDELETEMODE.NoMessage)
                    If (pclsFS.CheckFile(strF)) Then
                        My.Application.DoEvents()
                    Else
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
        Next

        ' The ini named on the command line is removed with the same three-try rule.
        strF = strIN & "\" & pstrSetupIniFilename
        For bytONOFF = 0 To 2
            If (pclsFS.CheckFile(strF)) Then
                pobjMF.FileDelete(strF, MyFunction.FILEDELETEMODE.NoMessage)
                If (pclsFS.CheckFile(strF)) Then
                    My.Application.DoEvents()
                Else
                    Exit For
                End If
            Else
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Undo helper with three modes. Mode 0 deletes the setup files next to this exe. Mode 1
    ''' removes the install folder, but only if OkKey_Click created it in this run. Mode 2 rolls
    ''' back the install from the setup log. OkKey_Click calls mode 2 and then mode 1, so logged
    ''' files, empty logged folders and the log itself go before the created folder is removed. All
    ''' errors are ignored.
    ''' </summary>
    Private Sub EndSetup(Optional ByVal EndMode As Integer = 0)
        On Error Resume Next

        Dim strMsg As String
        Dim strF As String			'ファイル情報リスト
        Dim strRet As String		'リターン情報格納用
        Dim strRegText As String	'レジストリ情報格納用
        Dim strLCL As String		'実行ファイルパス
        Dim colRFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim strOneFile() As String	'1行の展開結果
        Dim strFileInfo() As String	'ファイル情報の展開結果
        Dim intI As Integer			'ループカウンタ
        Dim intRead As Integer		'ファイル情報数
        Dim bytONOFF As Byte		'再試行カウンタ
        Dim objRS As System.Runtime.InteropServices.RegistrationServices	'アセンブリの登録

        strMsg = ""
        strRet = ""
        strRegText = ""
        objRS = New System.Runtime.InteropServices.RegistrationServices()
        bytONOFF = 0

        ' Any EndMode outside 0 to 2 does nothing.
        Select Case EndMode
            Case 0
                '最初にアクセスできるセットアップファイルをすべて削除
                DeleteSetupFiles()
            Case 1
                'フォルダを作成している場合ここで削除
                If (pbolMakeFolderFlg = True) Then
                    pobjMF.FolderDelete(InstallFolder.Text)
                End If
            Case 2
                '処理放棄モード
                'インストール時にログファイルが作成されていなければ処理無
                If (Not (pclsFS.CheckFile(pstrSetupLogFilename))) Then
                    Exit Sub
                End If

                'ログファイルが読み込めない（ファイルが空の場合なども）場合は処理無
                strF = pclsFS.TextFileReadAll(pstrSetupLogFilename, FSCls.FILEENCODETYPE.SHIFTJIS)
                ' Mode 2 returns quietly when there is no log, when the log is empty, or when it
                ' holds a single line with no break. These are the same checks OkKey2_Click
                ' applies.
                If (0 = Len(strF)) Then
                    Exit Sub
                End If

                'ログファイルを読み込めた場合は先ず分割し件数をチェックし処理無しを確認
                'その後、行単位で分割しログファイルを後ろから読む形で処理(削除時と同じ)

                strFileInfo = Split(strF, vbNewLine)
                ' UBound 0 means the split found no line break at all.
                intRead = UBound(strFileInfo)
                If (0 = intRead) Then
                    Exit Sub
                End If

                ' Lines are undone from last to first, skipping the final split piece. The install
                ' folder's MKDIR line is the first in the log, so the files inside it are handled
                ' before the folder test.
                For intI = (intRead - 1) To 0 Step -1
                    strOneFile = Nothing
                    strOneFile = Split(strFileInfo(intI), ",")
                    If Not (UBound(strOneFile) = 0) Then
                        Select Case UCase(strOneFile(0))
                            Case "MKDIR"
                                ' A logged folder is deleted only when GetFiles finds no files
                                ' directly in it. GetFiles lists files only, not subfolders.
                                colRFiles = My.Computer.FileSystem.GetFiles(strOneFile(1))
                                If (0 = colRFiles.Count) Then
                                    pclsFS.DeleteFolder(strOneFile(1))
                                End If

                            Case "COPYFILE"
                                'ファイルコピーの場合指定ファイルを削除
                                For bytONOFF = 0 To 10
                                    ' Up to eleven delete attempts (0 to 10), with DoEvents after
                                    ' each False result. A file that still cannot be deleted is
                                    ' left without any report in this mode.
                                    If (pclsFS.DeleteFile(strOneFile(1), FSCls.FILEDELETEMODE.NoMessage)) Then
                                        Exit For
                                    Else
                                        My.Application.DoEvents()
                                    End If
                                Next

                            Case "OVERWRITE"
                                '上書きコピーの場合新しくコピーしたものを消す
                                For bytONOFF = 0 To 10
                                    If (pclsFS.DeleteFile(strOneFile(1), FSCls.FILEDELETEMODE.NoMessage)) Then
                                        Exit For
                                    Else
                                        My.Application.DoEvents()
                                    End If
                                Next

                            Case "COPYCANCEL"

                            Case "BACKUPFILE"
                                'バックアップ名前変更の場合バックアップ名称を元に戻す
                                If (True = pclsFS.CheckFile(strOneFile(1))) Then
                                    For bytONOFF = 0 To 10
                                        If (pclsFS.DeleteFile(strOneFile(1), FSCls.FILEDELETEMODE.NoMessage)) Then
                                            strMsg = pclsFS.GetFileInfo(strOneFile(1), FSCls.GFIII.FolderName)
                                            pclsFS.Rename(strOneFile(1), strOneFile(2))
                                            Exit For
                                        Else
                                            My.Application.DoEvents()
                                        End If
                                    Next
                                Else
                                    ' The COPYFILE line after it has removed the copy already, as in the uninstall.
                                    pclsFS.Rename(strOneFile(1), strOneFile(2))
                                End If

                            ' Unregisters a logged assembly. It runs the installed copy of this
                            ' exe with /unasmreg, then polls up to eleven times for asmreg.log and
                            ' deletes it once it appears. On 64-bit systems the 32-bit tool
                            ' repeats the same call.
                            Case "REGASM"
                                'アセンブリの登録解除
                                strLCL = pstrSetupPath & "\" & pstrMyFilename
                                If (True = pclsFS.CheckFile(strLCL)) Then
                                    ' Field 1 of the REGASM line is the assembly path, passed
                                    ' quoted so paths with spaces stay one argument.
                                    pobjMF.ShellEx(strLCL, " /unasmreg """ & strOneFile(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                    For bytONOFF = 0 To 10
                                        If (True = pclsFS.CheckFile(pstrTempFolder & "\asmreg.log")) Then
                                            pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                                            Exit For
                                        Else
                                            My.Application.DoEvents()
                                        End If
                                    Next
                                End If
                                ' pstrAsmReg32Path exists only if MainWin_Load made the tool, so a
                                ' missing file skips this second pass.
                                If (True = pbolX64Flg) Then
                                    strLCL = pstrAsmReg32Path
                                    If (True = pclsFS.CheckFile(strLCL)) Then
                                        pobjMF.ShellEx(strLCL, " /unasmreg """ & strOneFile(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                        For bytONOFF = 0 To 10
                                            If (True = pclsFS.CheckFile(pstrTempFolder & "\asmreg.log")) Then
                                                pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                                                Exit For
                                            Else
                                                My.Application.DoEvents()
                                            End If
                                        Next
                                    End If
                                End If

                            Case "REGCOM"

                        End Select
                    End If
                Next
                ' After the entries, the log and the installer copies in the install folder are
                ' removed. That leaves less in the folder for EndSetup(1) to deal with.
                pclsFS.DeleteFile(pstrSetupLogFilename, FSCls.FILEDELETEMODE.NoMessage)
                'インストール先にコピーしたインストーラー関連ファイルを削除
                pclsFS.DeleteFile(pstrSetupPath & "\" & pstrMyFilename, FSCls.FILEDELETEMODE.NoMessage)
                pclsFS.DeleteFile(pstrSetupPath & "\asmreg.exe", FSCls.FILEDELETEMODE.NoMessage)
                pclsFS.DeleteFile(pstrSetupPath & "\asmreg32.exe", FSCls.FILEDELETEMODE.NoMessage)

        End Select

    End Sub

    ''' <summary>
    ''' Returns True once no window of the class it searches for exists. If such a window is found,
    ''' the user must first agree to close it. Each round then finds the window again and sends it
    ''' message 1182. If no popup is active, it also sends WM_CLOSE; both messages use a 500 ms
    ''' timeout. A popup makes the user close it by hand, and Cancel returns False.
    ''' </summary>
    Private Function EndHidemaru() As Boolean

        Dim HidemaruHandle As Integer
        Dim strMessage As String
        Dim LastPopup As Integer
        Dim intI As Integer

        '秀丸エディタが起動していないことを確認する。
        HidemaruHandle = FindWindow("Hidemaru32Class", vbNullString)
        ' intI only receives the result slot of SendMessageTimeout below.
        intI = 0
        If (HidemaruHandle <> 0) Then
            '秀丸エディタが起動している場合

            strMessage = "　秀丸エディタが動作中です。今すぐ終了させてもよろしいですか？"
            ' Declining returns False without sending anything to the window.
            If (MsgBoxResult.Yes <> MsgBox(strMessage, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text)) Then
                '秀丸エディタの終了を拒否された場合
                EndHidemaru = False
                Exit Function
            End If

            ' The loop ends only when FindWindow no longer finds the class, or when the user
            ' cancels. Several windows of the class are therefore closed one after another.
            Do
                '秀丸エディタに終了メッセージ送信
                HidemaruHandle = 0
                HidemaruHandle = FindWindow("Hidemaru32Class", vbNullString)
                If (HidemaruHandle = 0) Then
                    Exit Do
                End If
                ' The 500 ms timeout keeps a window that does not answer from blocking this loop
                ' for long.
                SendMessageTimeout(HidemaruHandle, 1182, 0, 0, 3, 500, intI)
                ' GetLastActivePopup returns the window itself when no popup is open. Any other
                ' non-zero handle means a dialog or message box is up.
                LastPopup = GetLastActivePopup(HidemaruHandle)

                ' While a popup is up, WM_CLOSE is not sent; Retry simply goes round the loop
                ' again.
                If ((Not LastPopup = HidemaruHandle) And (Not LastPopup = 0)) Then
                    '秀丸エディタがメッセージボックスかダイアログを出している場合
                    '処理は出来ないのでメッセージを出して再試行を行う
                    strMessage = "秀丸エディタが何かの作業中です。手動で終了させてから「再試行」ボタンを押してください。"
                    ' Cancel returns False, which makes CheckHidemaru fail and the caller end the
                    ' program.
                    If (MsgBoxResult.Cancel = MsgBox(strMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, Me.Text)) Then
                        EndHidemaru = False
                        Exit Function
                    End If
                Else
                    ' WM_CLOSE is sent only when no popup is open. The next round checks whether
                    ' the window has gone.
                    SendMessageTimeout(HidemaruHandle, WM_CLOSE, 0, 0, 3, 500, intI)
                End If
            Loop
        End If

        ' Also reached directly when no window was found at the start.
        EndHidemaru = True

    End Function

    ''' <summary>
    ''' Closes every window of the mail program's class, one at a time. The user is asked once per
    ''' window found, and no commands are sent while a popup is open. Two WM_COMMAND messages are
    ''' posted, and then the code waits up to 15 seconds for the window to disappear. Every Retry
    ''' goes back to the popup check for the same window. No or Cancel returns False; True is
    ''' returned only when FindWindow finds no such window.
    ''' </summary>
    Private Function EndHidemaruMail() As Boolean

        Dim TurukameHandle As Integer
        Dim strMessage As String
        Dim strTitle As String
        Dim lngTime As Integer

        ' The outer loop repeats FindWindow, so a second window of the class gets its own prompt
        ' after the first one is gone.
        Do
            TurukameHandle = FindWindow("TurukameFrame", vbNullString)
            If (0 = TurukameHandle) Then
                Exit Do
            End If
            ' The prompt uses the window's own title, so it names whatever that window shows.
            strTitle = GetWindowTitle(TurukameHandle)
            '秀丸メールが起動している場合
            strMessage = strTitle & "が動作中です。今すぐ終了させてもよろしいですか？"
            ' Answering anything but Yes returns False at once, before any message is posted.
            If (MsgBoxResult.Yes <> MsgBox(strMessage, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text)) Then
                '秀丸メールの終了を拒否された場合
                EndHidemaruMail = False
                Exit Function
            End If

' Retry target. IsWindow is tested first, so a window that closed in the meantime skips the popup
' check and the posts, and the wait loop ends straight away.
EndHidemaruMail_RETRY:
            '秀丸メールのダイアログが開いていないことを確認する。
            If (0 <> IsWindow(TurukameHandle)) AndAlso (GetLastActivePopup(TurukameHandle) <> TurukameHandle) Then
                strMessage = strTitle & "が何かの作業中です。手動で終了させてから「再試行」ボタンを押してください。"
                ' Retry repeats the popup check; Cancel returns False.
                If (MsgBoxResult.Retry = MsgBox(strMessage, MsgBoxStyle.Information Or MsgBoxStyle.RetryCancel, Me.Text)) Then
                    GoTo EndHidemaruMail_RETRY
                End If
                EndHidemaruMail = False
                Exit Function
            End If

            ' The two commands 40157 and 40085 are posted 100 ms apart, each only while the window
            ' still exists. PostMessage does not wait for them to be handled.
            If (0 <> IsWindow(TurukameHandle)) Then
                PostMessage(TurukameHandle, WM_COMMAND, 40157, 0)
            End If
            ' The pauses give the window time to react before the next post and before the wait
            ' starts.
            Sleep(100)
            If (0 <> IsWindow(TurukameHandle)) Then
                PostMessage(TurukameHandle, WM_COMMAND, 40085, 0)
            End If
            Sleep(100)
            ' GetTickCount counts milliseconds, so 15000 is a 15-second limit. For example, a wait
            ' started at tick 1,000,000 gives up at tick 1,015,000. DoEvents keeps this form
            ' responsive while polling.
            lngTime = GetTickCount()
            Do While (0 <> IsWindow(TurukameHandle))
                ' A popup that appears during the wait stops it and asks the user to finish by
                ' hand.
                If (GetLastActivePopup(TurukameHandle) <> TurukameHandle) Then
                    strMessage = strTitle & "が何かの作業中です。手動で終了させてから「再試行」ボタンを押してください。"
                    If (MsgBoxResult.Retry = MsgBox(strMessage, MsgBoxStyle.Information Or MsgBoxStyle.RetryCancel, Me.Text)) Then
                        GoTo EndHidemaruMail_RETRY
                    End If
                    EndHidemaruMail = False
                    Exit Function
                End If
                ' After 15 seconds the user may retry from the popup check or cancel, which
                ' returns False.
                If (15000 <= GetTickCount() - lngTime) Then
                    strMessage = strTitle & " の終了に失敗しました。手動で終了させてから「再試行」ボタンを押してください。"
                    If (MsgBoxResult.Retry = MsgBox(strMessage, MsgBoxStyle.Information Or MsgBoxStyle.RetryCancel, Me.Text)) Then
                        GoTo EndHidemaruMail_RETRY
                    End If
                    EndHidemaruMail = False
                    Exit Function
                End If
                My.Application.DoEvents()
            Loop
        Loop

        ' Reached only after FindWindow stops finding the class.
        EndHidemaruMail = True

    End Function

    ''' <summary>
    ''' For one AppTitle, only the mail program is closed. For all others, the editor is closed
    ''' first and then the mail program. Returns False as soon as either close is refused, and
    ''' MainWin_Load then ends the program.
    ''' </summary>
    Private Function CheckHidemaru(ByVal Mode As Integer) As Boolean
        On Error Resume Next

        Dim HidemaruHandle As Integer
        Dim strMessage As String
        Dim intI As Integer
        Dim strPW As String
        Dim strID As String

        strMessage = ""
        Select Case Mode
            Case 0
                strMessage = "インストール"
            Case 1
                strMessage = "アンインストール"
        End Select
        HidemaruHandle = 0
        strPW = ""
        strID = ""
        intI = 0

        ' The AppTitle alone picks which programs must be closed. Mode does not affect which
        ' functions are called.
        Select Case psttSetup.AppTitle
            Case "秀丸アドレス帳シンクロナイザ"
                If (False = EndHidemaruMail()) Then
                    CheckHidemaru = False
                    Exit Function
                End If
            Case Else
                '秀丸エディタを終了させる
                If (False = EndHidemaru()) Then
                    ' The mail program is not touched when the editor close is refused.
                    CheckHidemaru = False
                    Exit Function
                End If

                '秀丸メールも終了させる
                If (False = EndHidemaruMail()) Then
                    CheckHidemaru = False
                    Exit Function
                End If
        End Select

        CheckHidemaru = True

    End Function

    ''' <summary>
    ''' Opens the folder dialog at the deepest existing part of the current path. OK copies the
    ''' choice into InstallFolder; Cancel leaves the field unchanged.
    ''' </summary>
    Private Sub FolderKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderKey.Click

        Dim adblBufSize As Double
        Dim dirResult As System.Windows.Forms.DialogResult
        Dim intI As Integer
        Dim strChkPath As String

        FBD.Description = "　インストール先のフォルダを指定してください。"

        ' Trailing parts are removed one backslash at a time until FolderCheck finds a folder. For
        ' example, C:\Tools\New\App falls back to C:\Tools if only that exists.
        strChkPath = InstallFolder.Text
        Do
            If (True = pobjMF.FolderCheck(strChkPath, adblBufSize)) Then
                Exit Do
            Else
                intI = InStrRev(strChkPath, "\")
                ' With no backslash left, the remaining text is used as the start folder as it is.
                If (intI = 0) Then
                    Exit Do
                Else
                    strChkPath = Microsoft.VisualBasic.Left(strChkPath, intI - 1)
                End If
            End If
        Loop
        ' The new-folder button lets the user create the target here; OkKey_Click would also
        ' create a missing folder itself.
        FBD.SelectedPath = strChkPath
        FBD.ShowNewFolderButton = True
        dirResult = FBD.ShowDialog()
        Select Case dirResult
            Case System.Windows.Forms.DialogResult.OK
                InstallFolder.Text = FBD.SelectedPath
            Case System.Windows.Forms.DialogResult.Cancel
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Performs the install. It creates the target folder, checks every source file and the free
    ''' space, and picks a free log name. It then runs CopyWin for the file copy, applies registry
    ''' values, shortcuts and the Uninstall key, and logs each step that can be undone. A failed
    ''' copy or any runtime error rolls back with EndSetup(2) and then EndSetup(1), and returns to
    ''' the install panel. Success ends the program.
    ''' </summary>
    Private Sub OkKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkKey.Click
        On Error GoTo OkKey_Click_Error

        Dim adblBufSize As Double
        Dim strMsg As String
        Dim strTempFile As String	'ログファイルの内容
        Dim strExt As String
        Dim strLCL As String		'メニューのフォルダパス
        Dim lngFreeByte As Integer	'領域容量
        Dim intI As Integer			'ループカウンタ
        Dim intK As Integer
        Dim intCount As Integer
        Dim objWSO As Object		'ショートカット作成用
        Dim objShortcut As Object	'既存ショートカットの情報取得用
        Dim strAppID As String		'アプリケーション識別子
        Dim strCreatePath As String	'作成ファイルパス
        Dim strMenuName As String	'作成したメニューのログ
        Dim strMenuPath As String	'メニューのフォルダパス
        Dim strMenuFolder() As String	'メニューのフォルダ名
        Dim strOneFile() As String	'1行に展開する文字列
        Dim intPos As Integer
        Dim strVersion As String
        Dim strMajor As String
        Dim strMinor As String
        Dim strShortDir As String
        Dim strVerTail As String
        Dim strData As String
        Dim strSystemFolder As String
        Dim strNameOnly As String
        Dim strLinkPath As String

        Dim strObj1 As String
        Dim strObj2 As String
        Dim strObj3 As String
        Dim strObj4 As String
        Dim bolRegDiffers As Boolean

        Dim strLogName As String

        strMsg = ""
        strLogName = ""

        'インストール先フォルダの存在チェック
        '存在しないなら作成→成功なら続行

        pstrSetupPath = InstallFolder.Text

        ' When the folder is missing it is created. A failed create stops here, before anything
        ' else is written.
        If (False = pobjMF.FolderCheck(pstrSetupPath, adblBufSize)) Then
            If (Not (pobjMF.FolderCreate(pstrSetupPath))) Then
                strMsg = "　" & pstrSetupPath
                strMsg = strMsg & " の作成に失敗しました。"
                MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If
            ' The flag is set only when this click created the folder, so EndSetup(1) never
            ' removes a folder that already existed.
            pbolMakeFolderFlg = True
        End If

        '容量ワーク初期化
        pintAllFileSize = 0

        ' Every listed file must exist in pstrRunPath. The first missing one stops the install
        ' before anything is logged.
        For intI = 1 To MAXSETUPFILES
            If ("" = psttSetup.Files(intI).Filename) Then
                Exit For
            End If

            strExt = psttSetup.Files(intI).Filename
            ' The message shows the bare file name from the ini, not the full source path.
            If (True <> pclsFS.CheckFile(pstrRunPath & "\" & strExt)) Then
                strMsg = ""
                strMsg = strMsg & "　インストールファイルの" & vbNewLine & vbNewLine
                strMsg = strMsg & strExt & vbNewLine & vbNewLine
                strMsg = strMsg & "が見つかりません。" & vbNewLine
                strMsg = strMsg & "　インストールを中断します。"
                MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            Else
                ' FileLen returns bytes, so pintAllFileSize is a byte total.
                pintAllFileSize = pintAllFileSize + FileLen(pstrRunPath & "\" & strExt)
            End If
        Next intI
        ' The installer exe counts too, because it is expected in the install folder, where
        ' UninstallString later points.
        pintAllFileSize = pintAllFileSize + FileLen(pstrRunPath & "\" & pstrMyFilename)

        'インストール先ドライブにファイル全体の1.5倍のスペースがあるか検査する
        lngFreeByte = pclsFS.GetDriveFreeSpace(pstrSetupPath)

        ' Bytes are converted to megabytes and multiplied by 1.5, and GetDriveFreeSpace's result
        ' is compared in that unit. For example, 20 MB of files need at least 30 available.
        If ((pintAllFileSize / 1024 / 1024 * 1.5) > lngFreeByte) Then
            strMsg = ""
            strMsg = strMsg & "　指定されたインストール先ドライブの"
            strMsg = strMsg & "空き容量が足りません。" & vbNewLine
            MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If

        '作業ログファイル名を決める
        For intI = 0 To 99
            ' The log gets the first free name among head.log, head1.log up to head99.log; for
            ' example, setup.log, then setup1.log. If all of them exist, head99.log is used. Older
            ' logs for the same app are removed after the install succeeds.
            If (0 = intI) Then
                pstrSetupLogFilename = pstrSetupPath & "\" & pstrLogHead & ".log"
            Else
                pstrSetupLogFilename = pstrSetupPath & "\" & pstrLogHead & (intI) & ".log"
            End If
            ' This only checks existence. Contents of older logs are examined later, once the
            ' APPTITLE line is known.
            If (True <> pclsFS.CheckFile(pstrSetupLogFilename)) Then
                Exit For
            End If
        Next

        'インストール先フォルダ作成をログに書く
        InfoLog("MKDIR," & pstrSetupPath)

        ' The MKDIR line just written is the first line in the log. Rollback and uninstall both
        ' read bottom-up, so they reach it last, after the files inside the folder.
        InfoPanel.Visible = True
        InstallPanel.Visible = False

        pbolCopyResult = False
        ' pbolCopyResult is reset first. Unless the copy dialog sets it to True, the install
        ' counts as failed.
        CopyWin.ShowDialog()

        'コピー中止の場合は、ここまで作ったものを元に戻す
        If (pbolCopyResult = False) Then
            InfoLabel.Text = "インストールの復元処理中..."
            My.Application.DoEvents()
            ' Mode 2 removes what the log lists, including the log, before mode 1 removes the
            ' folder this click created.
            EndSetup(2)
            EndSetup(1)
            InfoPanel.Visible = False
            InstallPanel.Visible = True
            Exit Sub
        End If

        'レジストリの設定を行う(最大1000項目)
        InfoLabel.Text = "レジストリ情報を設定しています..."
        My.Application.DoEvents()

        ' strObj1 is reused for every log line built below, until it is finally set to the
        ' APPTITLE line.
        strObj1 = ""
        For intI = 1 To MAXSETUPFILES
            ' Registry entries stop at the first empty RegHKey. An entry is acted on only when
            ' HKey, Section and Type are all given.
            If ("" = psttSetup.Regs(intI).RegHKey) Then
                Exit For
            End If
            intK = 0
            strObj3 = ""
            intCount = 0
            strObj4 = ""
            strObj1 = ""
            bolRegDiffers = False

            'RegHKey/RegSection/RegTypeが記述されていた場合
            If (Not ("" = psttSetup.Regs(intI).RegHKey) And _
                Not ("" = psttSetup.Regs(intI).RegSection) And _
                Not ("" = psttSetup.Regs(intI).RegType)) Then

                'RegHKeyの値によってRegTopKeyに値を入れる
                Select Case UCase(psttSetup.Regs(intI).RegHKey)
                    ' An unknown hive name matches no case and leaves RegTopKey as the previous
                    ' entry set it.
                    Case "HKEY_CLASSES_ROOT"
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CLASSES_ROOT
                    Case "HKEY_CURRENT_USER"
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
                    Case "HKEY_LOCAL_MACHINE"
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
                    Case "HKEY_USERS"
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_USERS
                    Case "HKEY_PERFORMANCE_DATA"
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_PERFORMANCE_DATA
                    Case "HKEY_CURRENT_CONFIG"
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_CONFIG
                    Case "HKEY_DYN_DATA"
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_DYN_DATA
                End Select

                'Section値が\始まりの場合は除く
                If ("\" = Microsoft.VisualBasic.Left(psttSetup.Regs(intI).RegSection, 1)) Then
                    ' One leading backslash is dropped; for example, \Software\X becomes
                    ' Software\X. The trimmed value is stored back into the entry, so the REG log
                    ' line uses it too.
                    psttSetup.Regs(intI).RegSection = Mid(psttSetup.Regs(intI).RegSection, 2)
                End If
                pobjMF.RegSection = psttSetup.Regs(intI).RegSection

                '値の型に応じて現在の値と比較する
                Select Case psttSetup.Regs(intI).RegType
                    ' Only REG_DWORD and REG_SZ are compared. Any other type leaves bolRegDiffers
                    ' False, so nothing is written for that entry.
                    Case "REG_DWORD"
                        intCount = CInt(pobjMF.RegistoryGet(psttSetup.Regs(intI).RegKey, 0))
                        ' Val reads the ini text as a number, so "1" gives 1 and non-numeric text
                        ' gives 0.
                        intK = CInt(Val(psttSetup.Regs(intI).RegValue))
                        If (intK <> intCount) Then
                            bolRegDiffers = True
                        End If

                    Case "REG_SZ"
                        strObj4 = CStr(pobjMF.RegistoryGet(psttSetup.Regs(intI).RegKey, ""))
                        strObj3 = psttSetup.Regs(intI).RegValue
                        ' REG_SZ compares the ini text with the current value exactly, including
                        ' case.
                        If (strObj3 <> strObj4) Then
                            bolRegDiffers = True
                        End If
                End Select

                'レジストリの値が既存と異なる場合
                If (True = bolRegDiffers) Then
                    'TITLE指定が存在するなら確認メッセージを表示
                    If ("" <> psttSetup.Regs(intI).RegTitle) Then
                        strMsg = ""
                        strMsg = strMsg & "　" & psttSetup.AppTitle & "を正常に動作させるためにレジストリに保存されている" & vbNewLine
                        strMsg = strMsg & "『" & psttSetup.Regs(intI).RegTitle & "』の設定値を変更する必要があります。" & vbNewLine & vbNewLine
                        strMsg = strMsg & "　レジストリの設定値を変更してもよろしいですか？"

                        ' When an entry has a RegTitle, Yes writes the new value. Only a
                        ' successful write logs a REG line carrying the old value. For example, a
                        ' DWORD read as 0 and wanted as 1 logs
                        ' "REG,HKEY_CURRENT_USER,Software\X,Key,0". No leaves the value unchanged
                        ' and logs nothing.
                        If (MsgBoxResult.Yes = MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, _
                                             Me.Text)) Then
                            'TITLEが存在しかつ変更可能なら
                            strMsg = ""
                            Select Case psttSetup.Regs(intI).RegType
                                Case "REG_DWORD"
                                    ' intCount still holds the value read before the change, so
                                    ' the log keeps what the registry held before this install.
                                    If (True = pobjMF.RegistorySave(psttSetup.Regs(intI).RegKey, intK)) Then
                                        strObj1 = "REG," & psttSetup.Regs(intI).RegHKey & "," & _
                                                           psttSetup.Regs(intI).RegSection & "," & _
                                                           psttSetup.Regs(intI).RegKey & "," & _
                                                           intCount
                                        InfoLog(strObj1)
                                        strMsg = strMsg & "　レジストリの変更を行いました。" & vbNewLine
                                    Else
                                        strMsg = strMsg & "　レジストリの変更が正常に行えませんでした。" & vbNewLine
                                    End If
                                Case "REG_SZ"
                                    If (True = pobjMF.RegistorySave(psttSetup.Regs(intI).RegKey, strObj3)) Then
                                        strObj1 = "REG," & psttSetup.Regs(intI).RegHKey & "," & _
                                                           psttSetup.Regs(intI).RegSection & "," & _
                                                           psttSetup.Regs(intI).RegKey & "," & _
                                                           strObj4
                                        InfoLog(strObj1)
                                        strMsg = strMsg & "　レジストリの変更を行いました。" & vbNewLine
                                    Else
                                        strMsg = strMsg & "　レジストリの変更が正常に行えませんでした。" & vbNewLine
                                    End If
                            End Select
                            ' The result box is shown for both success and failure of the write.
                            MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
                        Else
                            'TITLEが存在し変更を拒否された場合
                            strMsg = ""
                            strMsg = strMsg & "　レジストリ『" & psttSetup.Regs(intI).RegTitle & "』の変更がキャンセルされました。" & vbNewLine & vbNewLine
                            strMsg = strMsg & "　インストール作業後に該当する設定項目の変更を手作業で行う必要があるかもしれません。" & vbNewLine
                            MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        End If
                    Else
                        ' Entries without a RegTitle are written without asking and logged the
                        ' same way on success. A failure here is silent.
                        strMsg = ""
                        'Titleが存在しない場合
                        Select Case psttSetup.Regs(intI).RegType
                            Case "REG_DWORD"
                                If (True = pobjMF.RegistorySave(psttSetup.Regs(intI).RegKey, intK)) Then
                                    strObj1 = "REG," & psttSetup.Regs(intI).RegHKey & "," & _
                                                       psttSetup.Regs(intI).RegSection & "," & _
                                                       psttSetup.Regs(intI).RegKey & "," & _
                                                       intCount
                                    InfoLog(strObj1)
                                End If
                            Case "REG_SZ"
                                If (True = pobjMF.RegistorySave(psttSetup.Regs(intI).RegKey, strObj3)) Then
                                    strObj1 = "REG," & psttSetup.Regs(intI).RegHKey & "," & _
                                                       psttSetup.Regs(intI).RegSection & "," & _
                                                       psttSetup.Regs(intI).RegKey & "," & _
                                                       strObj4
                                    InfoLog(strObj1)
                                End If
                        End Select
                    End If
                End If
            End If
        Next intI

        'removereg情報をログへ書き込む
        For intI = 1 To MAXSETUPFILES
            ' REMOVEREG entries stop at the first empty RegHKey.
            If ("" = psttSetup.RemoveRegs(intI).RegHKey) Then
                Exit For
            End If
            ' Nothing is removed now; the line only records hive, section and key for RemoveReg at
            ' uninstall time.
            strObj1 = "REMOVEREG," & psttSetup.RemoveRegs(intI).RegHKey & "," & _
                                     psttSetup.RemoveRegs(intI).RegSection & "," & _
                                     psttSetup.RemoveRegs(intI).RegKey
            InfoLog(strObj1)
        Next intI

        'スタートアップにショートカットを作る
        strObj1 = ""
        strObj2 = ""
        strObj3 = ""
        strObj4 = ""
        strCreatePath = ""
        ' A checked startup option creates the shortcut for the current user and logs MAKESICON
        ' with the created path. An unchecked one deletes an existing shortcut of the same name
        ' and logs nothing.
        If (StartupOpt.CheckState = System.Windows.Forms.CheckState.Checked) Then
            If ("" <> psttSetup.StartupInfo) Then
                InfoLabel.Text = "スタートアップにショートカットを作成しています..."
                My.Application.DoEvents()

                'StartupInfoを分割する
                strOneFile = Split(psttSetup.StartupInfo, ",")
                ' StartupInfo is "name,path[,arguments[,icon[,icon index]]]". Path and icon go
                ' through ConvMacro, and an icon index is joined back to the icon as "icon,index".
                strObj1 = strOneFile(0)	'ショートカット名
                strObj2 = ConvMacro(strOneFile(1))	'実行パス
                If (UBound(strOneFile) > 1) Then
                    strObj3 = strOneFile(2)	'コマンドライン
                    If (UBound(strOneFile) > 2) Then
                        strObj4 = ConvMacro(strOneFile(3))	'アイコン
                        If (UBound(strOneFile) > 3) Then
                            strObj4 = strObj4 & "," & strOneFile(4)	'アイコン番号
                        End If
                    End If
                End If

                'アドレス帳シンクロナイザは既存のスタートアップの引数を引き継ぐ
                If ("秀丸アドレス帳シンクロナイザ" = psttSetup.AppTitle) Then
                    ' For one AppTitle, an existing shortcut whose Arguments are exactly "/s"
                    ' passes "/s" on to the new one. WScript.Shell's CreateShortcut opens an
                    ' existing .lnk for reading its properties.
                    strExt = pclsSYSTEM.GetSpecialFolder(clsSystem.GSF.Startup, True) & "\" & strObj1 & ".lnk"
                    If (True = pclsFS.CheckFile(strExt)) Then
                        objWSO = CreateObject("WScript.Shell")
                        If Not (objWSO Is Nothing) Then
                            objShortcut = objWSO.CreateShortcut(strExt)
                            If Not (objShortcut Is Nothing) Then
                                ' Any other argument text is ignored, and strObj3 keeps the
                                ' arguments from StartupInfo.
                                If (objShortcut.Arguments = "/s") Then
                                    strObj3 = "/s"
                                End If
                                objShortcut = Nothing
                            End If
                            objWSO = Nothing
                        End If
                    End If
                End If

                ' MakeShortCutMenu returns the created .lnk path through strCreatePath. That exact
                ' path is logged so uninstall deletes that file.
                If (False = pclsFS.MakeShortCutMenu(FSCls.MSCMMM.CURRENTUSERS_STARTUP, "", strObj1, _
                                                    strObj2, strObj3, strObj4, True, strCreatePath)) Then
                    strMsg = ""
                    strMsg = strMsg & "　スタートアップメニューへの登録に失敗しました。" & vbNewLine
                    MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
                Else
                    strObj1 = "MAKESICON," & strCreatePath
                    InfoLog(strObj1)
                End If
            End If
        Else
            ' This runs only when StartupInfo is set, so apps without a startup shortcut never
            ' touch the Startup folder.
            If ("" <> psttSetup.StartupInfo) Then
                'スタートアップ登録を外した場合はショートカットも消す
                strOneFile = Split(psttSetup.StartupInfo, ",")
                strObj1 = strOneFile(0)	'ショートカット名
                ' The file name rebuilt here has the same form as the one the /s check reads: the
                ' Startup folder, the shortcut name and ".lnk".
                strExt = pclsSYSTEM.GetSpecialFolder(clsSystem.GSF.Startup, True) & "\" & strObj1 & ".lnk"
                If (True = pclsFS.CheckFile(strExt)) Then
                    pclsFS.DeleteFile(strExt, FSCls.FILEDELETEMODE.NoMessage)
                End If
            End If
        End If

        'メニューにショートカットを作る
        '成功したときのみログに情報を追加
        If (MenuOpt.CheckState = System.Windows.Forms.CheckState.Checked) Then
            ' The menu is built only when the option is checked and MenuPath is set. Its shortcuts
            ' go under the all-users Programs folder.
            If ("" <> psttSetup.MenuPath) Then
                InfoLabel.Text = "メニューを作成しています..."
                My.Application.DoEvents()
                strLCL = ""
                ' A MenuPath of "無し" leaves strLCL empty. Any other value loses one leading and
                ' one trailing backslash; for example, "\Tools\App\" becomes "Tools\App".
                If ("無し" <> psttSetup.MenuPath) Then
                    strLCL = psttSetup.MenuPath
                    '最初が\なら消す
                    If ("\" = Mid(strLCL, 1, 1)) Then
                        strLCL = Mid(strLCL, 2)
                    End If
                    '最後が\なら消す
                    If ("\" = Mid(strLCL, Len(strLCL), 1)) Then
                        strLCL = Mid(strLCL, 1, Len(strLCL) - 1)
                    End If
                End If

                strMenuName = ""
                ' Each menu item becomes a shortcut. Successful ones are collected as MAKESICON
                ' lines and written after the MKDIR lines below, so uninstall deletes the
                ' shortcuts before it tests the folders.
                For intI = 1 To MAXSETUPFILES
                    If ("" = psttSetup.MenuItem(intI).Title) Then
                        Exit For
                    End If
                    strCreatePath = ""
                    If (False <> pclsFS.MakeShortCutMenu(FSCls.MSCMMM.ALLUSERS_PROGRAMS, strLCL, _
                                                        psttSetup.MenuItem(intI).Title, _
                                                        ConvMacro(psttSetup.MenuItem(intI).AppPath), _
                                                        ConvMacro(psttSetup.MenuItem(intI).CLine), _
                                                        ConvMacro(psttSetup.MenuItem(intI).IconInfo), True, strCreatePath)) Then
                        strObj1 = "MAKESICON," & strCreatePath
                        strMenuName = strMenuName & strObj1 & vbNewLine
                    End If
                Next intI
                ' The last created shortcut path is searched, ignoring case, for the raw MenuPath
                ' to find the Programs prefix. Each comma-separated piece of MenuPath is then
                ' appended in turn, with an MKDIR line logged for each folder built so far. When
                ' the last shortcut failed, strCreatePath is empty and no MKDIR is logged.
                intPos = InStr(1, strCreatePath, psttSetup.MenuPath, CompareMethod.Text)
                If (0 <> intPos) Then
                    strMenuPath = Mid(strCreatePath, 1, intPos - 1)
                    strMenuFolder = Split(psttSetup.MenuPath, ",")
                    For intI = 0 To strMenuFolder.Length - 1
                        strMenuPath = strMenuPath & strMenuFolder(intI)
                        InfoLog("MKDIR," & strMenuPath)
                        strMenuPath = strMenuPath & "\"
                    Next
                End If
                ' strMenuName holds several lines joined by vbNewLine and is written with one
                ' InfoLog call.
                InfoLog(strMenuName)
            End If
        End If

        'ShortcutInfoの情報を元にデスクトップにショートカット作成
        If (ShortcutOpt.CheckState = System.Windows.Forms.CheckState.Checked) Then
            If ("" <> psttSetup.ShortcutInfo) Then
                InfoLabel.Text = "ショートカットを作成しています..."
                My.Application.DoEvents()
                strOneFile = Nothing
                ' ShortcutInfo must have at least four comma fields: name, target, arguments and
                ' icon. The last three are expanded by ConvMacro.
                strOneFile = Split(psttSetup.ShortcutInfo, ",")
                '成功したときはログに追加
                strCreatePath = ""
                ' The desktop shortcut goes to the all-users desktop and is logged only on
                ' success.
                If (False <> pclsFS.MakeShortCutMenu(FSCls.MSCMMM.ALLUSERS_DESKTOP, "", _
                strOneFile(0), ConvMacro(strOneFile(1)), ConvMacro(strOneFile(2)), ConvMacro(strOneFile(3)), True, strCreatePath)) Then
                    strObj1 = "MAKESICON," & strCreatePath
                    InfoLog(strObj1)
                End If
            End If
        End If

        'アンインストール情報をレジストリに書き込む
        InfoLabel.Text = "アンインストール情報を設定しています..."
        My.Application.DoEvents()

        ' strAppID is the setup file name without its extension, and it names the Uninstall
        ' subkey. It equals the AppKey that uninstall mode derives from the APPTITLE line; for
        ' example, "app.exe" gives ...\Uninstall\app.
        strAppID = psttSetup.SetupFilename
        intI = InStrRev(strAppID, ".")
        If (0 <> intI) Then
            strAppID = Microsoft.VisualBasic.Left(strAppID, intI - 1)
        End If
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
        pobjMF.RegSection = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strAppID

        'バージョン情報を取得
        strData = ""
        ' The version comes from the installed main file, and only the first dot splits it. For
        ' example, "1.2.3" gives major "1" and minor "2.3"; without a dot both stay empty.
        strVersion = pclsFS.GetFileVersion(pstrSetupPath & "\" & psttSetup.SetupFilename)
        strMajor = ""
        strMinor = ""
        If ("" <> strVersion) Then
            intPos = InStr(1, strVersion, ".", CompareMethod.Text)
            If (0 <> intPos) Then
                strMajor = Mid(strVersion, 1, intPos - 1)
                strMinor = Mid(strVersion, intPos + 1)
            End If
        End If

        'パスにバージョン情報が付いている場合は取得し表示に使用
        strShortDir = My.Application.Info.DirectoryPath	'パスを確保
        ' A beta or alpha tag is read from the folder the installer runs from. The version with
        ' its dots removed is searched from the right, and a following "b" or "a" plus up to three
        ' digits is appended. For example, version "1.23" and folder C:\dl\app123b4 give "1.23β4".
        strNameOnly = strVersion.Replace(".", "")
        intI = InStrRev(strShortDir, strNameOnly)
        If (0 <> intI) Then
            ' Only the single character right after the match is tested. A match not followed by b
            ' or a leaves the version unchanged.
            If ("b" = LCase(Mid(strShortDir, intI + Len(strNameOnly), 1))) Then
                'ベータ
                strVerTail = Mid(strShortDir, (intI + Len(strNameOnly) + 1))
                strObj3 = ""
                ' The digit loop stops at the first non-digit. With no digits, no tag is added
                ' even when the letter matched.
                For intI = 1 To 3
                    '数字
                    If (Mid(strVerTail, intI, 1) Like "[0-9]") Then
                        strObj3 = strObj3 & Mid(strVerTail, intI, 1)
                    Else
                        Exit For
                    End If
                Next intI
                If (strObj3 <> "") Then
                    strVersion = strVersion & "β" & strObj3
                End If
            ElseIf ("a" = LCase(Mid(strShortDir, intI + Len(strNameOnly), 1))) Then
                'アルファ
                strVerTail = Mid(strShortDir, (intI + Len(strNameOnly) + 1))
                strObj3 = ""
                For intI = 1 To 3
                    '数字
                    If (Mid(strVerTail, intI, 1) Like "[0-9]") Then
                        strObj3 = strObj3 & Mid(strVerTail, intI, 1)
                    Else
                        Exit For
                    End If
                Next intI
                If (strObj3 <> "") Then
                    strVersion = strVersion & "α" & strObj3
                End If
            End If
        End If
        ' DisplayName is "title (version)". The same version string goes to DisplayVersion, and
        ' the major and minor parts are saved under two pairs of names.
        strData = psttSetup.AppTitle & " (" & strVersion & ")"
        pobjMF.RegistorySave("DisplayName", strData)
        pobjMF.RegistorySave("InstallLocation", pstrSetupPath)
        pobjMF.RegistorySave("Publisher", psttSetup.PublisherName)
        pobjMF.RegistorySave("DisplayVersion", strVersion)
        pobjMF.RegistorySave("VersionMajor", strMajor)
        pobjMF.RegistorySave("VersionMinor", strMinor)
        pobjMF.RegistorySave("MajorVersion", strMajor)
        pobjMF.RegistorySave("MinorVersion", strMinor)

        'オプション有無のレジストリ
        If (StartupOpt.CheckState = System.Windows.Forms.CheckState.Checked) Then
            ' The option states saved here are read back by MainWin_Load as the defaults for the
            ' next install of the same app.
            pobjMF.RegistorySave("StartupOpt", 1)
        Else
            pobjMF.RegistorySave("StartupOpt", 0)
        End If
        If (MenuOpt.CheckState = System.Windows.Forms.CheckState.Checked) Then
            pobjMF.RegistorySave("MenuOpt", 1)
        Else
            pobjMF.RegistorySave("MenuOpt", 0)
        End If
        If (ShortcutOpt.CheckState = System.Windows.Forms.CheckState.Checked) Then
            pobjMF.RegistorySave("ShortcutIconOpt", 1)
        Else
            pobjMF.RegistorySave("ShortcutIconOpt", 0)
        End If

        ' strObj1 now holds the APPTITLE line, written as the last log line. The log-cleanup loops
        ' below match older logs against this exact text, so strObj1 must not be reassigned before
        ' them.
        strObj1 = "APPTITLE," & psttSetup.AppTitle & "," & psttSetup.SetupFilename
        InfoLog(strObj1)

        'システムフォルダを取得
        strSystemFolder = pobjMF.GetSystemFolder()

        'アンインストールストリング
        strNameOnly = pclsFS.GetFileInfo(pstrSetupLogFilename, FSCls.GFIII.Name)
        ' UninstallString runs the installed copy of this exe with /u and the quoted log path,
        ' adding /h for add-ins; for example, C:\App\setup.exe /u "C:\App\setup.log". The /u mode
        ' then starts again from the temp folder.
        If (psttSetup.AddinFlg = True) Then
            '/hをつけて起動
            pobjMF.RegistorySave("UninstallString", pstrSetupPath & "\" & pstrMyFilename & " /u /h """ & pstrSetupLogFilename & """")
        Else
            '/hをつけないで起動
            pobjMF.RegistorySave("UninstallString", pstrSetupPath & "\" & pstrMyFilename & " /u """ & pstrSetupLogFilename & """")
        End If

        'DisplayIconはアイコンのフルパスを入れる
        pobjMF.RegistorySave("DisplayIcon", pstrSetupPath & "\" & pstrMyFilename)

        'SKLIBレジストリ設定
        SetSKLIB(strAppID, pstrSetupPath)

        InfoLabel.Text = "アンインストール用の情報ファイルを用意しています..."
        My.Application.DoEvents()

        ' WScript.Shell's SpecialFolders gives the all-users Startup folder used for strLinkPath.
        objWSO = CreateObject("WScript.Shell")
        ' strLinkPath names one specific shortcut in the all-users Startup folder. It is deleted
        ' only together with an older log whose text mentions it.
        strLinkPath = objWSO.SpecialFolders.Item("AllUsersStartup") & "\秀丸リマインダ.lnk"

        '以前に作成したログファイルがあって内部にこのsetupを含む情報が書き込まれていれば削除
        strTempFile = ""
        intI = 0
' Checks head.log up to head99.log (intI 0 to 99), skipping the log just written. An older log
' containing the same APPTITLE line belongs to an earlier install of this app and is deleted, so
' only one log remains for this app.
LOOP_LOG:
        strLogName = ""
        If (0 = intI) Then
            strLogName = pstrSetupPath & "\" & pstrLogHead & ".log"
        Else
            strLogName = pstrSetupPath & "\" & pstrLogHead & intI & ".log"
        End If
        ' The current log is compared without regard to case, so it is never deleted by its own
        ' sweep.
        If (LCase(strLogName) <> LCase(pstrSetupLogFilename)) Then
            If (True = pclsFS.CheckFile(strLogName)) Then
                strTempFile = ""
                strTempFile = pclsFS.TextFileReadAll(strLogName, FSCls.FILEENCODETYPE.SHIFTJIS)
                ' The match is on the whole "APPTITLE,title,setupfile" text, so logs of other apps
                ' in the same folder are kept.
                If (0 <> InStr(1, strTempFile, strObj1)) Then
                    If (0 <> InStr(1, strTempFile, strLinkPath, CompareMethod.Text)) Then
                        pclsFS.DeleteFile(strLinkPath, FSCls.FILEDELETEMODE.NoMessage)
                    End If
                    pclsFS.DeleteFile(strLogName, FSCls.FILEDELETEMODE.NoMessage)
                End If
            End If
        End If
        intI = intI + 1
        ' GoTo forms a counted loop; stopping at 100 covers the same 0 to 99 range as the name
        ' search in this handler.
        If (100 <> intI) Then
            GoTo LOOP_LOG
        End If

        strTempFile = ""
        intI = 0
' The same sweep for the fixed names setup.log up to setup99.log, covering logs named "setup"
' whatever this exe is called.
LOOP_SETUPLOG:
        strLogName = ""
        If (0 = intI) Then
            strLogName = pstrSetupPath & "\setup.log"
        Else
            strLogName = pstrSetupPath & "\setup" & intI & ".log"
        End If
        If (LCase(strLogName) <> LCase(pstrSetupLogFilename)) Then
            If (True = pclsFS.CheckFile(strLogName)) Then
                strTempFile = ""
                strTempFile = pclsFS.TextFileReadAll(strLogName, FSCls.FILEENCODETYPE.SHIFTJIS)
                If (0 <> InStr(1, strTempFile, strObj1)) Then
                    pclsFS.DeleteFile(strLogName, FSCls.FILEDELETEMODE.NoMessage)
                End If
            End If
        End If
        intI = intI + 1
        If (100 <> intI) Then
            GoTo LOOP_SETUPLOG
        End If

        ' The same call as the /swcode repair mode, here with the title of the app just installed.
        SetSWCode(psttSetup.AppTitle)

        'スカイドライブ処理用チェックコードを検索し記録する
        SetSkyDriveFlg()

        InfoLabel.Text = "インストールは正常に完了しました。"
        My.Application.DoEvents()

        strMsg = ""
        strMsg = strMsg & "　" & psttSetup.AppTitle & " のインストールは正常に完了しました。" & vbNewLine & vbNewLine
        ' The closing hint depends on add-in status. Add-ins, except one title, are told to check
        ' in the editor; other apps are told to start from the Start button.
        If (psttSetup.AddinFlg = True) Then
            Select Case psttSetup.AppTitle
                Case "秀丸アドレス帳シンクロナイザ"
                Case Else
                    strMsg = strMsg & "　秀丸エディタを起動してご確認ください。" & vbNewLine
            End Select
        Else
            strMsg = strMsg & "　スタートボタンから" & psttSetup.AppTitle & "を起動してご利用ください。" & vbNewLine
        End If
        MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)

        ' Some titles get a second message about options that must be set before use.
        Select Case psttSetup.AppTitle
            Case "秀丸パブリッシャー"
                strMsg = ""
                strMsg = strMsg & "　秀丸パブリッシャーを使用するには、秀丸エディタの動作環境ダイアログの"
                strMsg = strMsg & "「印刷」にて「秀丸パブリッシャーを使用」と言うオプションの設定を行ってください。" & vbNewLine & vbNewLine
                strMsg = strMsg & "　オプションの設定後、秀丸エディタの印刷コマンドを実行して印刷ダイアログとして"
                strMsg = strMsg & "秀丸パブリッシャーのダイアログが表示されることを確認してください。"
                MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
            Case "Hidemarnet Explorer with FTPS"
                strMsg = ""
                strMsg = strMsg & "　Hidemarnet Explorer with FTPSを使用するには、秀丸エディタの動作環境ダイアログの"
                strMsg = strMsg & "「ファイル」にて「Hidemarnet Explorerを使う」と言うオプションの設定を行ってください。" & vbNewLine
                strMsg = strMsg & "　更に、詳細ボタンを押して「「ファイル」メニューに「Web」サブメニューを入れる」"
                strMsg = strMsg & "オプションも設定しておくと便利です。" & vbNewLine & vbNewLine
                strMsg = strMsg & "　「バージョン」ボタンを押して「Hidemarnet Explorer with FTPSについて」というダイアログが"
                strMsg = strMsg & "表示されれば正常にインストールされています。"
                MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
            Case "秀丸アマゾンサーチ"
                strMsg = ""
                strMsg = strMsg & "　秀丸アマゾンサーチを利用するには、スタートメニュー内の「秀丸アマゾンサーチ」から実行してください。" & vbNewLine
                MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
            Case "秀丸アドレス帳シンクロナイザ"
                strMsg = ""
                strMsg = strMsg & "　" & psttSetup.AppTitle & "を利用するには、Googleアカウントに、"
                strMsg = strMsg & psttSetup.AppTitle & "を登録する必要があります。" & vbNewLine & vbNewLine
                strMsg = strMsg & "　登録方法につきましては、インストール後にスタートメニューから"
                strMsg = strMsg & psttSetup.AppTitle & "を起動して、設定ダイアログの「Googleアカウント」"
                strMsg = strMsg & "の説明で確認してください。"
                MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
        End Select

        ' A successful install closes the form and ends the program here.
        Me.Close()
        End

        Exit Sub

' Any runtime error shows one message and rolls back what the log holds, as a failed copy does.
OkKey_Click_Error:
        MsgBox("　インストールプログラムでエラーが発生しました。", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Me.Text)
        ' Rollback uses pstrSetupLogFilename and pbolMakeFolderFlg as they stand when the error
        ' occurs, in the same order as after a failed copy.
        EndSetup(2)
        EndSetup(1)
        InfoPanel.Visible = False
        InstallPanel.Visible = True
    End Sub

    ''' <summary>
    ''' Keeps MessageLabel inset by half a margin in MainPanel on every resize, including when
    ''' MainWin_Load stretches MainPanel for the closing message.
    ''' </summary>
    Private Sub MainPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainPanel.Resize
        pobjMF.ControlMove(MessageLabel, CInt(pclsCTL.FORMMARGIN / 2), CInt(pclsCTL.FORMMARGIN / 2), _
                           CInt(MainPanel.ClientRectangle.Width - pclsCTL.FORMMARGIN), _
                           CInt(MainPanel.ClientRectangle.Height - pclsCTL.FORMMARGIN))
    End Sub

    ''' <summary>
    ''' Close raises FormClosed, which removes the temporary tool and any unused system-folder
    ''' executables.
    ''' </summary>
    Private Sub CancelKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey.Click
        Me.Close()
    End Sub

    Private Sub CancelKey2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Performs the uninstall. It first collects the user hives whose app settings point to the
    ''' same install folder. It then undoes the setup log from the bottom up and gathers problems
    ''' into strWork. pbolUninstallFlg becomes True only when a deleted file's name equals
    ''' SetupFilename. Only then are the log, installer copies, Uninstall key and empty install
    ''' folder removed, so a failed run can be repeated from the same entry. All errors are ignored.
    ''' </summary>
    Private Sub OkKey2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkKey2.Click
        On Error Resume Next

        Dim strF As String 'ファイル情報
        Dim strCL As String 'コマンドライン
        Dim strMsg As String
        Dim strBackupPath As String
        Dim intI As Integer
        Dim intK As Integer
        Dim intCount As Integer
        Dim intRead As Integer
        Dim strSearch() As String
        Dim strSearchPath() As String
        Dim strUserFields() As String
        Dim strOneFile() As String
        Dim strFileInfo() As String
        Dim strObj1 As String
        Dim strObj2 As String
        Dim bolBreak As Boolean
        Dim bolOVW As Boolean
        Dim strNameOnly As String
        Dim strLinkPath As String
        Dim strStartupLink As String
        Dim strWork As String
        Dim strRegKey1 As String

        strBackupPath = ""
        bolBreak = False
        bolOVW = False
        strWork = ""
        intCount = 0
        strLinkPath = ""
        intK = 0
        ReDim strSearch(-1)
        ReDim strSearchPath(-1)

        'HKEY_USERS配下で同じインストール先を設定しているユーザーを探す
        pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_USERS
        pclsREG.SubKey = ""
        ' Lists the HKEY_USERS subkeys. strSearchPath gets one slot per count returned, is filled
        ' from index 0 with matching users, and is left empty after them.
        intK = pclsREG.GetSubkeys(strSearch)
        intCount = 0
        ReDim strSearchPath(intK)

        For intK = 0 To (strSearch.Length - 1)
            ' Only subkeys whose name contains S-1-5-21, the identifier prefix of user accounts,
            ' are examined.
            If (0 <> InStr(1, strSearch(intK), "S-1-5-21", CompareMethod.Text)) Then
                strWork = ""
                pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_USERS
                strRegKey1 = ""

                ' The stored install path is read from a per-app key. One title uses Conf with
                ' value AppPath; every other title uses Config with value MyPath.
                Select Case psttSetup.AppTitle
                    Case "秀丸パブリッシャー"
                        pclsREG.SubKey = strSearch(intK) & "\Software\Evdeza\" & psttSetup.AppKey & "\Conf"
                        strRegKey1 = "AppPath"
                    Case Else
                        pclsREG.SubKey = strSearch(intK) & "\Software\Evdeza\" & psttSetup.AppKey & "\Config"
                        strRegKey1 = "MyPath"
                End Select

                If (True = pclsREG.GetValue(strRegKey1, "", strWork)) Then
                    If ("" <> strWork) Then
                        ' A case-insensitive match with InstallPath records that user's SID; its
                        ' copies of the REMOVEREG keys are deleted later.
                        If (LCase(psttSetup.InstallPath) = LCase(strWork)) Then
                            strSearchPath(intCount) = strSearch(intK)
                            intCount = intCount + 1
                        End If
                    End If
                End If
            End If
        Next

        'アンインストール情報ログが無い場合は処理無
        strWork = ""
        ' The flag starts False. Early exits below return with the form unchanged when the log is
        ' missing, empty or has no line break.
        pbolUninstallFlg = False
        If (True <> pclsFS.CheckFile(pstrSetupLogFilename)) Then
            Exit Sub
        End If

        'ログファイルが読み込めない（ファイルが空の場合なども）場合は処理無
        strF = pclsFS.TextFileReadAll(pstrSetupLogFilename, FSCls.FILEENCODETYPE.SHIFTJIS)
        ' The log is read as Shift-JIS, the same encoding the rollback in EndSetup uses.
        If (0 = Len(strF)) Then
            Exit Sub
        End If

        'ログファイルを読み込めた場合は先ず分割し件数をチェックし処理無しを確認
        'その後、行単位で分割しログファイルを後ろから読む形で処理

        strFileInfo = Split(strF, vbNewLine)
        intRead = UBound(strFileInfo)
        ' A single line without a break counts as nothing to undo.
        If (0 = intRead) Then
            Exit Sub
        End If

        ' The uninstall panel is swapped for the progress panel before the slow loop starts;
        ' DoEvents repaints it.
        InfoLabel.Text = "アンインストールの実行中..."
        InfoPanel.Visible = True
        UnInstallPanel.Visible = False
        My.Application.DoEvents()

        ' Undoes entries from last to first, so shortcuts and files go before the MKDIR folders
        ' logged earlier. Each case retries up to ten times with DoEvents and adds a report line
        ' on failure.
        For intI = (intRead - 1) To 0 Step -1
            strOneFile = Nothing
            strOneFile = Split(strFileInfo(intI), ",")
            If Not (UBound(strOneFile) = 0) Then
                Select Case UCase(strOneFile(0))
                    Case "MKDIR"
                        intK = 0
                        Do
                            ' A folder is removed only when GetFileCount reports it empty and
                            ' DeleteFolder succeeds. After ten failed rounds it is left in place
                            ' with no report line.
                            If (0 = pclsFS.GetFileCount(strOneFile(1), FSCls.GFCM.All)) AndAlso (True = pclsFS.DeleteFolder(strOneFile(1))) Then
                                intK = 0
                                Exit Do
                            End If
                            intK = intK + 1
                            If (10 = intK) Then
                                Exit Do
                            End If
                            My.Application.DoEvents()
                        Loop

                    ' Ten delete attempts. A shortcut that survives them is named in the final
                    ' report.
                    Case "MAKESICON"
                        intK = 0
                        bolBreak = False
                        Do
                            If (True = pclsFS.DeleteFile(strOneFile(1), _
                                                     FSCls.FILEDELETEMODE.NoMessage)) Then
                                bolBreak = True
                                Exit Do
                            End If
                            My.Application.DoEvents()
                            intK = intK + 1
                            If (10 = intK) Then
                                Exit Do
                            End If
                            My.Application.DoEvents()
                        Loop
                        If (bolBreak = False) Then
                            strWork = strWork & "・インストール時に作成したショートカットファイル「"
                            strWork = strWork & strOneFile(1) & "」"
                            strWork = strWork & "が削除できませんでした。" & vbNewLine
                        End If

                    Case "COPYFILE"
                        intK = 0
                        bolBreak = False
                        ' strNameOnly is the bare file name used in the SetupFilename comparison.
                        ' Paths containing sk.lib.dll are deleted only when IsDeleteSKLIB returns
                        ' True; otherwise bolBreak stays False and the file is reported as not
                        ' deleted.
                        strNameOnly = pclsFS.GetFileInfo(strOneFile(1), FSCls.GFIII.Name)
                        '除外条件判定
                        If (-1 = strOneFile(1).IndexOf("sk.lib.dll")) Then
                            Do
                                If (True = pclsFS.DeleteFile(strOneFile(1), _
                                                             FSCls.FILEDELETEMODE.NoMessage)) Then
                                    bolBreak = True
                                    Exit Do
                                End If
                                My.Application.DoEvents()
                                intK = intK + 1
                                If (10 = intK) Then
                                    Exit Do
                                End If
                                My.Application.DoEvents()
                            Loop
                        Else
                            ' Same ten-try loop as for other files, run only when IsDeleteSKLIB
                            ' allows it.
                            If (True = IsDeleteSKLIB(strOneFile(1))) Then
                                Do
                                    If (True = pclsFS.DeleteFile(strOneFile(1), _
                                                             FSCls.FILEDELETEMODE.NoMessage)) Then
                                        bolBreak = True
                                        Exit Do
                                    End If
                                    My.Application.DoEvents()
                                    intK = intK + 1
                                    If (10 = intK) Then
                                        Exit Do
                                    End If
                                    My.Application.DoEvents()
                                Loop
                            End If
                        End If
                        ' Deleting the file whose name equals SetupFilename, ignoring case, sets
                        ' pbolUninstallFlg. For example, a COPYFILE line for C:\App\app.exe with
                        ' SetupFilename "app.exe" does this.
                        If (bolBreak = True) Then
                            If (LCase(psttSetup.SetupFilename) = LCase(strNameOnly)) Then
                                pbolUninstallFlg = True
                            End If
                        Else
                            strWork = strWork & "・インストール時にコピーしたファイル「"
                            strWork = strWork & strOneFile(1) & "」"
                            strWork = strWork & "が削除できませんでした。" & vbNewLine
                        End If

                    Case "OVERWRITE"
                        intK = 0
                        bolBreak = False
                        ' Same deletion rules as COPYFILE, with its own report wording for
                        ' overwritten files.
                        strNameOnly = pclsFS.GetFileInfo(strOneFile(1), FSCls.GFIII.Name)
                        '除外条件判定
                        If (-1 = strOneFile(1).IndexOf("sk.lib.dll")) Then
                            Do
                                If (True = pclsFS.DeleteFile(strOneFile(1), _
                                                             FSCls.FILEDELETEMODE.NoMessage)) Then
                                    bolBreak = True
                                    Exit Do
                                End If
                                My.Application.DoEvents()
                                intK = intK + 1
                                If (10 = intK) Then
                                    Exit Do
                                End If
                            Loop
                        Else
                            If (True = IsDeleteSKLIB(strOneFile(1))) Then
                                Do
                                    If (True = pclsFS.DeleteFile(strOneFile(1), _
                                                             FSCls.FILEDELETEMODE.NoMessage)) Then
                                        bolBreak = True
                                        Exit Do
                                    End If
                                    My.Application.DoEvents()
                                    intK = intK + 1
                                    If (10 = intK) Then
                                        Exit Do
                                    End If
                                Loop
                            End If
                        End If
                        If (bolBreak = True) Then
                            If (LCase(psttSetup.SetupFilename) = LCase(strNameOnly)) Then
                                pbolUninstallFlg = True
                            End If
                        Else
                            strWork = strWork & "・インストール時に上書きコピーしたファイル「"
                            strWork = strWork & strOneFile(1) & "」"
                            strWork = strWork & "が削除できませんでした。" & vbNewLine
                        End If

                    ' COPYCANCEL lines are deleted by the same rules but are never reported and
                    ' never set pbolUninstallFlg.
                    Case "COPYCANCEL"
                        intK = 0
                        bolBreak = False
                        strNameOnly = pclsFS.GetFileInfo(strOneFile(1), FSCls.GFIII.Name)
                        '除外条件判定
                        If (-1 = strOneFile(1).IndexOf("sk.lib.dll")) Then
                            Do
                                If (True = pclsFS.DeleteFile(strOneFile(1), _
                                                             FSCls.FILEDELETEMODE.NoMessage)) Then
                                    bolBreak = True
                                    Exit Do
                                End If
                                My.Application.DoEvents()
                                intK = intK + 1
                                If (10 = intK) Then
                                    Exit Do
                                End If
                            Loop
                        Else
                            If (True = IsDeleteSKLIB(strOneFile(1))) Then
                                Do
                                    If (True = pclsFS.DeleteFile(strOneFile(1), _
                                                             FSCls.FILEDELETEMODE.NoMessage)) Then
                                        bolBreak = True
                                        Exit Do
                                    End If
                                    My.Application.DoEvents()
                                    intK = intK + 1
                                    If (10 = intK) Then
                                        Exit Do
                                    End If
                                Loop
                            End If
                        End If
                        'バックアップされたファイルは無いのでバックアップ要素には触れなくてよい

                    Case "BACKUPFILE"
                        ' Failures of the delete and of the Rename to field 2 each add their own
                        ' report line. A successful delete of a file named SetupFilename also sets
                        ' pbolUninstallFlg.
                        intK = 0
                        bolBreak = False
                        bolOVW = False
                        strNameOnly = pclsFS.GetFileInfo(strOneFile(1), FSCls.GFIII.Name)
                        If (True = pclsFS.CheckFile(strOneFile(1))) Then
                            Do
                                If (True = pclsFS.DeleteFile(strOneFile(1), _
                                                             FSCls.FILEDELETEMODE.NoMessage)) Then
                                    bolBreak = True
                                    strBackupPath = pclsFS.GetFileInfo(strOneFile(1), FSCls.GFIII.FolderName)
                                    ' bolOVW records whether Rename succeeded; it drives the
                                    ' separate restore report below.
                                    If (True = pclsFS.Rename(strOneFile(1), strOneFile(2))) Then
                                        bolOVW = True
                                    End If
                                    Exit Do
                                End If
                                My.Application.DoEvents()
                                intK = intK + 1
                                If (10 = intK) Then
                                    Exit Do
                                End If
                                My.Application.DoEvents()
                            Loop
                            If (True = bolBreak) Then
                                If (LCase(psttSetup.SetupFilename) = LCase(strNameOnly)) Then
                                    pbolUninstallFlg = True
                                End If
                            Else
                                strWork = strWork & "・インストール時にコピーしたファイル「"
                                strWork = strWork & strOneFile(1) & "」"
                                strWork = strWork & "が削除できませんでした。" & vbNewLine
                            End If

                            If (False = bolOVW) Then
                                strWork = strWork & "・インストール時にバックアップしたファイル「"
                                strWork = strWork & strOneFile(2) & "」"
                                strWork = strWork & "を復元できませんでした。" & vbNewLine
                            End If

                        Else
                            strBackupPath = pclsFS.GetFileInfo(strOneFile(1), FSCls.GFIII.FolderName)

                            If (True = pclsFS.Rename(strOneFile(1), strOneFile(2))) Then
                                bolOVW = True
                            End If

                            If (False = bolOVW) Then
                                strWork = strWork & "・インストール時にバックアップしたファイル「"
                                strWork = strWork & strOneFile(2) & "」"
                                strWork = strWork & "を復元できませんでした。" & vbNewLine
                            End If
                        End If

                    ' Removes the logged key, then the same section under each user hive found at
                    ' the start. It finally calls RemoveRegSKLIB with that user list.
                    Case "REMOVEREG"
                        ' The log fields are passed in their raw layout: tag, hive, section, key.
                        RemoveReg(strOneFile)

                        '同じインストール先を設定している各ユーザーのキーも削除する
                        For intK = 0 To (strSearchPath.Length - 1)
                            ' The user list ends at its first empty slot.
                            If (strSearchPath(intK) = "") Then
                                Exit For
                            End If

                            ' strUserFields copies the log line's layout. Slot 0 is unused, slot 1
                            ' is "HKEY_USERS", slot 2 is the user's SID plus the logged section
                            ' (for example "S-1-5-21-...\Software\X"), and slot 3 is the key name.
                            ReDim strUserFields(strOneFile.Length)
                            strUserFields(1) = "HKEY_USERS"
                            strUserFields(2) = strSearchPath(intK) & "\" & strOneFile(2)

                            If (UBound(strUserFields) > 2) Then
                                strUserFields(3) = strOneFile(3)
                            End If

                            RemoveReg(strUserFields)
                            strUserFields = Nothing
                        Next

                        ' Called once per REMOVEREG line, with the whole user list.
                        RemoveRegSKLIB(strSearchPath)

                    ' Unregistration first uses the installed copy of this exe, then on 64-bit
                    ' systems the 32-bit tool. The sk.lib.dll rule from the file cases applies to
                    ' both.
                    Case "REGASM"
                        'アセンブリの登録解除
                        'まず通常の解除を試みその後64bitOSなら32bit版でも解除
                        strNameOnly = psttSetup.InstallPath & "\" & pstrMyFilename
                        ' When the installed exe is already gone, the normal unregistration is
                        ' skipped.
                        If (True = pclsFS.CheckFile(strNameOnly)) Then
                            ' A stale asmreg.log is deleted first, so the poll below only sees the
                            ' file this run writes.
                            If (True = pclsFS.CheckFile(pstrTempFolder & "\asmreg.log")) Then
                                pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                            End If
                            If (-1 = strOneFile(1).IndexOf("sk.lib.dll")) Then
                                pobjMF.ShellEx(strNameOnly, " /unasmreg """ & strOneFile(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                intK = 0
                                Do
                                    ' The poll gives up after ten rounds and does not read whether
                                    ' the log says TRUE or FALSE.
                                    If (True = pclsFS.CheckFile(pstrTempFolder & "\asmreg.log")) Then
                                        pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                                        Exit Do
                                    End If
                                    My.Application.DoEvents()
                                    intK = intK + 1
                                    If (10 = intK) Then
                                        Exit Do
                                    End If
                                Loop
                            Else
                                If (True = IsDeleteSKLIB(strOneFile(1))) Then
                                    pobjMF.ShellEx(strNameOnly, " /unasmreg """ & strOneFile(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                    intK = 0
                                    Do
                                        If (True = pclsFS.CheckFile(pstrTempFolder & "\asmreg.log")) Then
                                            pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                                            Exit Do
                                        End If
                                        My.Application.DoEvents()
                                        intK = intK + 1
                                        If (10 = intK) Then
                                            Exit Do
                                        End If
                                    Loop
                                End If
                            End If
                        End If
                        ' pstrAsmReg32Path exists only if Load made the tool, so a missing file
                        ' skips this pass.
                        If (True = pbolX64Flg) Then
                            strNameOnly = pstrAsmReg32Path
                            If (True = pclsFS.CheckFile(strNameOnly)) Then
                                If (True = pclsFS.CheckFile(pstrTempFolder & "\asmreg.log")) Then
                                    pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                                End If
                                If (-1 = strOneFile(1).IndexOf("sk.lib.dll")) Then
                                    pobjMF.ShellEx(strNameOnly, " /unasmreg """ & strOneFile(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                    intK = 0
                                    Do
                                        If (True = pclsFS.CheckFile(pstrTempFolder & "\asmreg.log")) Then
                                            pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                                            Exit Do
                                        End If
                                        My.Application.DoEvents()
                                        intK = intK + 1
                                        If (10 = intK) Then
                                            Exit Do
                                        End If
                                    Loop
                                Else
                                    If (True = IsDeleteSKLIB(strOneFile(1))) Then
                                        pobjMF.ShellEx(strNameOnly, " /unasmreg """ & strOneFile(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                        intK = 0
                                        Do
                                            If (True = pclsFS.CheckFile(pstrTempFolder & "\asmreg.log")) Then
                                                pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                                                Exit Do
                                            End If
                                            My.Application.DoEvents()
                                            intK = intK + 1
                                            If (10 = intK) Then
                                                Exit Do
                                            End If
                                        Loop
                                    End If
                                End If
                            End If
                        End If

                    ' regsvr32 with /u /s unregisters silently. On 64-bit Windows, the SysWOW64
                    ' copy then repeats the call for the 32-bit registration, but only if that
                    ' file exists.
                    Case "REGCOM"
                        'COMコンポーネントの登録解除
                        strCL = "regsvr32.exe"
                        ' The first call names regsvr32.exe without a folder, leaving the search
                        ' to the process launch.
                        pobjMF.ShellEx(strCL, " /u /s """ & strOneFile(1) & """", MyFunction.SHEX.shexWSHidden, True, 0)
                        strObj1 = ""	'\Windows
                        strObj2 = ""	'\Windows\SysWOW64
                        strObj1 = pobjMF.GetWindowsFolder()
                        ' GetWindowsFolder plus SysWOW64 gives the 32-bit system folder path.
                        strObj2 = strObj1 & "\SysWOW64"
                        strCL = strObj2 & "\regsvr32.exe"
                        If (True = pclsFS.CheckFile(strCL)) Then
                            pobjMF.ShellEx(strCL, " /u /s """ & strOneFile(1) & """", MyFunction.SHEX.shexWSHidden, True, 0)
                        End If

                    Case Else
                End Select
            End If
        Next
        ' For one title, a Startup shortcut named after the app is removed outside the log. The
        ' other listed title has no extra step.
        Select Case psttSetup.AppTitle
            Case "秀丸パブリッシャー"
            Case "秀丸アドレス帳シンクロナイザ"
                strStartupLink = pclsSYSTEM.GetSpecialFolder(clsSystem.GSF.Startup, True) & "\" & psttSetup.AppTitle & ".lnk"
                If (True = pclsFS.CheckFile(strStartupLink)) Then
                    pclsFS.DeleteFile(strStartupLink, FSCls.FILEDELETEMODE.NoMessage)
                End If
        End Select

        '本体の削除に成功した場合は残りのファイルとアンインストール情報を消す
        If (pbolUninstallFlg = True) Then
            ' Runs only after the main file was deleted. It removes the log, the registration
            ' tools in both the run folder and the install folder, the installed exe, the original
            ' setup exe passed on the command line, and the Uninstall key.
            pclsFS.DeleteFile(pstrSetupLogFilename, FSCls.FILEDELETEMODE.NoMessage)
            pclsFS.DeleteFile(strLinkPath, FSCls.FILEDELETEMODE.NoMessage)
            pclsFS.DeleteFile(pstrRunPath & "\asmreg.exe", FSCls.FILEDELETEMODE.NoMessage)
            pclsFS.DeleteFile(psttSetup.InstallPath & "\asmreg.exe", FSCls.FILEDELETEMODE.NoMessage)
            pclsFS.DeleteFile(pstrRunPath & "\asmreg32.exe", FSCls.FILEDELETEMODE.NoMessage)
            pclsFS.DeleteFile(psttSetup.InstallPath & "\asmreg32.exe", FSCls.FILEDELETEMODE.NoMessage)
            pclsFS.DeleteFile(psttSetup.InstallPath & "\" & pstrMyFilename, FSCls.FILEDELETEMODE.NoMessage)
            ' pstrORGSetupFilePath is the path /u appended, so the installed exe that started the
            ' temp copy is removed here.
            pclsFS.DeleteFile(pstrORGSetupFilePath, FSCls.FILEDELETEMODE.NoMessage)
            DeleteUninstallReg()
            ' The install folder is removed only when GetFileCount finds nothing left in it.
            If (0 = pclsFS.GetFileCount(psttSetup.InstallPath, FSCls.GFCM.All)) Then
                pclsFS.DeleteFolder(psttSetup.InstallPath)
            End If
            ' The running temp copy's own path goes to DeleteFileForReboot, since a running exe
            ' cannot delete itself.
            pclsFS.DeleteFileForReboot(pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileName))
        End If

        '全ての処理完了後に完了メッセージを表示
        Me.Enabled = True
        ' The form is hidden before the report, so only the message box remains visible.
        Me.Hide()

        strMsg = ""
        strMsg = strMsg & "　" & psttSetup.AppTitle & " のアンインストールを実行しました。" & vbNewLine & vbNewLine

        ' The report says success with or without a list of leftovers, or failure with the list.
        ' strWork holds one line per problem.
        If (pbolUninstallFlg = True) Then
            If (0 = Len(strWork)) Then
                strMsg = strMsg & "　アンインストール処理は正常に完了しました。" & vbNewLine
            Else
                strMsg = strMsg & "　アンインストール処理は正常に完了しましたが次の問題が発生しました。" & vbNewLine & vbNewLine
                strMsg = strMsg & strWork & vbNewLine
            End If
        Else
            strMsg = strMsg & "　アンインストール処理は正常に完了出来ませんでした。" & vbNewLine
            strMsg = strMsg & "アンインストール時に次の問題が発生しました。" & vbNewLine & vbNewLine
            strMsg = strMsg & strWork & vbNewLine
        End If
        MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)

        ' Some titles get a note that their data or template folder was kept.
        Select Case psttSetup.AppTitle
            Case "秀丸リマインダ"
                strMsg = ""
                strMsg = "　秀丸リマインダのデータフォルダは削除されずに残っています。" & vbNewLine & vbNewLine
                strMsg = strMsg & "　そのまま残しておいて問題ありませんが、削除する場合は手作業で削除をお願いします。" & vbNewLine
                MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
            Case "秀丸パブリッシャー"
                strMsg = ""
                strMsg = "　秀丸パブリッシャーの印刷テンプレートフォルダは削除されずに残っています。" & vbNewLine
                strMsg = strMsg & "　そのまま残しておいても問題ありませんが、削除する場合は"
                strMsg = strMsg & "手作業で削除をお願いします。" & vbNewLine
                MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
            Case "秀丸アドレス帳シンクロナイザ"

            Case "Hidemarnet Explorer with FTPS"

        End Select

        ' Uninstall always ends the program here, whatever the outcome.
        Me.Close()
        End

    End Sub

    ''' <summary>
    ''' Chooses a template folder whose last component must be "Template", in any letter case.
    ''' Another choice can be accepted with "\Template" appended, or No reopens the dialog. The
    ''' dialog starts at the deepest existing part of the current text, as FolderKey_Click does.
    ''' </summary>
    Private Sub FolderKey2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderKey2.Click
        Dim adblBufSize As Double
        Dim dirResult As System.Windows.Forms.DialogResult
        Dim intI As Integer
        Dim strChkPath As String
        Dim strMsg As String

' Return point for No in the name check. The description is rebuilt from scratch, so it does not
' grow on repeats.
Select_Folder:
        FBD.Description = "　印刷テンプレート保存フォルダを指定してください。" & vbNewLine
        FBD.Description = FBD.Description & "　選択フォルダ名は「Template」としてください。" & vbNewLine

        ' The walk up to an existing folder uses TemplateFolder's current text, which a No answer
        ' leaves unchanged.
        strChkPath = TemplateFolder.Text
        Do
            If (True = pobjMF.FolderCheck(strChkPath, adblBufSize)) Then
                Exit Do
            Else
                intI = InStrRev(strChkPath, "\")
                If (intI = 0) Then
                    Exit Do
                Else
                    strChkPath = Microsoft.VisualBasic.Left(strChkPath, intI - 1)
                End If
            End If
        Loop
        FBD.SelectedPath = strChkPath
        FBD.ShowNewFolderButton = True
        dirResult = FBD.ShowDialog()
        Select Case dirResult
            Case System.Windows.Forms.DialogResult.OK
            Case Else
                Exit Sub
        End Select

        ' Cancel or any result other than OK left the handler above, so SelectedPath here is the
        ' user's choice.
        strChkPath = FBD.SelectedPath
        intI = InStrRev(strChkPath, "\")
        ' The last path component: for example, D:\Data\template gives "template", which passes
        ' the case-insensitive check.
        strChkPath = Mid(strChkPath, intI + 1)

        ' A folder already named Template is taken as it is.
        If (LCase(strChkPath) = "template") Then
            TemplateFolder.Text = FBD.SelectedPath
            Exit Sub
        Else
            strMsg = "　フォルダ名が「Template」では無いので" & vbNewLine & vbNewLine
            strMsg = strMsg & "　" & FBD.SelectedPath & "\Template" & vbNewLine & vbNewLine
            strMsg = strMsg & "に設定されますがよろしいですか？"
            ' Yes appends \Template to the chosen path, No opens the dialog again, and any other
            ' result leaves TemplateFolder unchanged.
            Select Case MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Application.Info.Title)
                Case MsgBoxResult.Yes
                    TemplateFolder.Text = FBD.SelectedPath & "\Template"
                    Exit Sub
                Case MsgBoxResult.No
                    ' Back to the top; the dialog opens again from TemplateFolder's unchanged
                    ' text.
                    GoTo Select_Folder
                Case Else
                    Exit Sub
            End Select
        End If

    End Sub
End Class
