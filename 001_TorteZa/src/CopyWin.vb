''' <summary>
''' Runs the file-copy stage of an install in a small progress window, then registers the copied
''' components before handing control back to MainWin. Load lays out the label, progress bar and
''' cancel button and starts CopyTimer, and one timer tick does all the work. That tick copies the
''' program's own files, then copies each entry of psttSetup.Files into its ConvMacro-converted
''' folder under the rule chosen by CopyFlg or by the OverWriteWin dialog. It then hides the window
''' and registers entries flagged by RegFlg. Folders made and files copied, overwritten, skipped,
''' backed up or registered are written through InfoLog, and the outcome goes back in the shared
''' pbolCopyResult.
''' </summary>
Public Class CopyWin
    ''' <summary>
    ''' Set by CancelKey_Click and read only in the registration loop of CopyTimer_Tick, so a click
    ''' during the copy loop is acted on only when registration begins.
    ''' </summary>
    Private mbolCancelFlg As Boolean

    '機能：フォームロード
    '返り：なし
    '機能：フォームロード時の処理
    Private Sub CopyWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 変数宣言
        '-------------------------------------------------------------------------------
        ' ロジック
        '-------------------------------------------------------------------------------

        ' ステータス表示
        pobjMF.ControlMove(CopyFileName, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, -1, -1)
        ' The progress bar sits half a margin below the status label, spans the client width minus
        ' a margin on each side, and is two margins tall.
        pobjMF.ControlMove(PB, CopyFileName.Left, CopyFileName.Top + CopyFileName.Height + (pclsCTL.FORMMARGIN / 2), Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN * 2), pclsCTL.FORMMARGIN * 2)
        CancelKey.Text = "キャンセル"
        CancelKey.Width = pclsCTL.BUTTONWIDTH
        ' The button caption is put into the label briefly so the label's width can be read as the
        ' caption's width; the label is emptied again below.
        CopyFileName.Text = CancelKey.Text
        ' The button keeps BUTTONWIDTH unless the caption plus a margin on each side is at least
        ' that wide, in which case the button takes that width.
        If (CopyFileName.Width + (pclsCTL.FORMMARGIN * 2)) >= pclsCTL.BUTTONWIDTH Then
            CancelKey.Width = CopyFileName.Width + (pclsCTL.FORMMARGIN * 2)
        End If
        CopyFileName.Text = ""
        pobjMF.ControlMove(CancelKey, Me.ClientRectangle.Width - (pclsCTL.FORMMARGIN + CancelKey.Width), PB.Top + PB.Height + (pclsCTL.FORMMARGIN / 2), -1, pclsCTL.BUTTONHEIGHT)
        ' Height covers the whole window, so the title bar height from GetTitleHeight is added to
        ' the bottom of the button plus one and a half margins.
        Me.Height = CancelKey.Top + CancelKey.Height + pclsCTL.FORMMARGIN + (pclsCTL.FORMMARGIN / 2) + pobjMF.GetTitleHeight
        ' Pressing Esc clicks CancelKey, which only raises mbolCancelFlg.
        Me.CancelButton = CancelKey
        Text = "ファイルのコピー"
        ' The copy window opens over MainWin's top-left corner.
        Me.Left = MainWin.Left
        Me.Top = MainWin.Top
        ' The work is started from a 100 ms timer rather than from Load, so the window is shown
        ' before copying begins.
        CopyTimer.Interval = 100
        CopyTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Does the whole install in one pass: it copies the files, then registers them, and finally
    ''' sets pbolCopyResult and closes the form. Each early stop shows a message and closes the form
    ''' at that point.
    ''' </summary>
    Private Sub CopyTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyTimer.Tick
        ' Any runtime error in this handler shows one message and ends the copy as failed, so the
        ' install is rolled back.
        On Error GoTo CopyTimer_Tick_Error
        ' 変数宣言
        ' 配列
        Dim strList() As String              ' 同期データ配列
        '　数値
        Dim bolFlg As Boolean                ' サブルーチン復帰値
        Dim dblPathSize As Double            ' ディレクトリ空き容量
        Dim intCopyFileCount As Integer      ' コピーファイル数
        Dim intBackupNo As Integer           ' バックアップ番号
        Dim intTmpVal As Integer             ' 検索ポジション
        Dim intFile As Integer               ' 【ファイル管理用】ファイルアクセス用
        Dim intFileVer As Integer            ' 【ファイル管理用】ファイルバージョン管理用
        Dim intCopiedSize As Integer         ' 【ファイル管理用】コピー済みサイズ
        Dim intDeleteFileCount As Integer    ' 【ファイル管理用】削除ファイル数
        ' 文字
        Dim strInfo As String                ' DeF情報出力
        Dim strPath1 As String               ' パス
        Dim strPath2 As String               ' パス
        Dim strPath3 As String               ' パス
        Dim strTmpStr1 As String             ' 作業用文字列
        Dim strTmpStr2 As String             ' 作業用文字列
        Dim strLogString As String = ""      ' インフォログ        
        Dim strErrMsg As String = ""         ' エラーメッセージ
        ' 他クラス
        Dim objRS As System.Runtime.InteropServices.RegistrationServices
        Dim strSysFolder As String
        '-------------------------------------------------------------------------------
        ' タイマーのストップ
        CopyTimer.Enabled = False
        ' The timer is stopped first because the DoEvents calls below pump messages, and a running
        ' timer would enter this handler again in the middle of a copy.
        CopyTimer.Interval = 100
        ' プログレスバー設定
        PB.Minimum = 0
        ' Progress is counted in bytes, so the maximum is the total size held in pintAllFileSize
        ' and the value is the running sum of copied file lengths.
        PB.Maximum = pintAllFileSize
        ' 各種変数イニシャライズ
        '　ファイルコピー
        mbolCancelFlg = False
        strInfo = ""
        dblPathSize = 0
        intCopyFileCount = 0
        strErrMsg = ""
        strLogString = ""
        intBackupNo = 0
        intFileVer = 0
        intCopiedSize = 0
        intDeleteFileCount = 0
        'オブジェクト宣言
        strSysFolder = pobjMF.GetSystemFolder
        '　マイファイル（TorteZa.exeを指定フォルダへコピー）
        ' The files it runs with go along, logged so that the uninstall and the rollback remove them.
        For Each strTmpStr1 In CopyMyFiles(pstrRunPath, pstrSetupPath)
            ' Each name CopyMyFiles returns is logged as copied to pstrSetupPath, except
            ' pstrMyFilename itself.
            If strTmpStr1 <> pstrMyFilename Then InfoLog("COPYFILE," & pstrSetupPath & "\" & strTmpStr1)
        Next
        intCopyFileCount = 1
        ' ファイル分回す
        For intFile = 1 To MAXSETUPFILES
            ' Reset for each file, so an existing file whose CopyFlg is not 0, 1 or 2 falls
            ' through to a plain copy with result 0.
            pintOverWriteResult = 0
            ' ファイル情報からパス情報設定
            If psttSetup.Files(intFile).Filename = "" Then
                ' The list ends at the first entry with an empty Filename; indexing starts at 1
                ' and goes no further than MAXSETUPFILES.
                Exit For
            End If
            'コピー中の表示
            CopyFileName.Text = psttSetup.Files(intFile).Filename & " のコピー中..."
            ' DoEvents lets the label repaint before the copy blocks the thread.
            My.Application.DoEvents()
            ' ファイル情報からパス情報設定
            strPath1 = ConvMacro(psttSetup.Files(intFile).InstallPath)
            ' A False result means the folder is missing, and only then is creation tried.
            bolFlg = pobjMF.FolderCheck(strPath1, dblPathSize)
            If bolFlg = False Then
                bolFlg = pobjMF.FolderCreate(strPath1)
                If bolFlg = False Then
                    'フォルダー作成できず
                    strErrMsg = ""
                    strErrMsg = "　インストールファイルの" & vbCrLf
                    strErrMsg = strErrMsg & psttSetup.Files(intFile).Filename & vbCrLf
                    strErrMsg = strErrMsg & "をインストールするフォルダ" & vbCrLf
                    strErrMsg = strErrMsg & strPath1 & vbCrLf
                    strErrMsg = strErrMsg & "が作成できませんでした。" & vbCrLf
                    strErrMsg = strErrMsg & "　インストールを中断します。"
                    MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                    Me.Close()
                    Exit Sub
                Else
                    ' Only folders this run actually created are logged, so folders that already
                    ' existed are not listed as made by the install.
                    strLogString = "MKDIR," & strPath1
                    InfoLog(strLogString)
                End If
            End If

            ' 上書き有無判定（ファイル上書き整列に移行）
            If pclsFS.CheckFile(strPath1 & "\" & psttSetup.Files(intFile).Filename) = True Then
                '現在はコピーフラグ別
                Select Case psttSetup.Files(intFile).CopyFlg
                    ' CopyFlg 0 asks the user: the dialog is filled with the source (pstrRunPath)
                    ' and destination dates and sizes.
                    Case 0
                        OverWriteWin.Text = "ファイルコピーの確認"
                        strErrMsg = ""
                        strErrMsg = "　コピーしようとしているファイルは、コピー先にすでに" '確認ウィンドウの警告表示
                        strErrMsg = strErrMsg & "同名のファイルが存在します。" & vbCrLf '確認ウィンドウの警告表示
                        strErrMsg = strErrMsg & "　「上書きする」ボタンを押すと上書きコピーを行います。" & vbCrLf
                        strErrMsg = strErrMsg & "　「コピーしない」ボタンを押すとコピーせずに次のファイルの処理に移行します。" & vbCrLf
                        strErrMsg = strErrMsg & "　「バックアップ」ボタンを押すと元のファイルをバックアップしてコピーを行います。"
                        OverWriteWin.InfoLabel.Text = strErrMsg
                        OverWriteWin.SFilename.Text = psttSetup.Files(intFile).Filename
                        OverWriteWin.DFilename.Text = psttSetup.Files(intFile).Filename
                        strErrMsg = ""

                        ' Source details come from the run folder and destination details come
                        ' from the install folder.
                        Dim SFiledate As Date = pclsFS.GetFileInfo(pstrRunPath & "\" & psttSetup.Files(intFile).Filename, FSCls.GFIII.LastWriteTime)
                        strErrMsg = "日付　 ： " & SFiledate & vbCrLf
                        Dim SFilesize As Integer = pclsFS.GetFileInfo(pstrRunPath & "\" & psttSetup.Files(intFile).Filename, FSCls.GFIII.Length)
                        ' The format groups digits, so 1234567 shows as 1,234,567; a length beyond
                        ' Integer range raises an error and goes to the handler.
                        strErrMsg = strErrMsg & "サイズ ： " & Format(SFilesize, "###,###,###,###") & "byte" & vbCrLf

                        OverWriteWin.SFileInfo.Text = strErrMsg
                        strErrMsg = ""

                        Dim DFiledate As Date = pclsFS.GetFileInfo(strPath1 & "\" & psttSetup.Files(intFile).Filename, FSCls.GFIII.LastWriteTime)
                        strErrMsg = "日付　 ： " & DFiledate & vbCrLf
                        Dim DFilesize As Integer = pclsFS.GetFileInfo(strPath1 & "\" & psttSetup.Files(intFile).Filename, FSCls.GFIII.Length)
                        strErrMsg = strErrMsg & "サイズ ： " & Format(DFilesize, "###,###,###,###") & "byte" & vbCrLf

                        OverWriteWin.DFileInfo.Text = strErrMsg
                        OverWriteWin.RemoveControl()
                        ' Zeroed just before ShowDialog, so the value read after the dialog is
                        ' whatever OverWriteWin leaves in it, or 0 if it sets nothing.
                        pintOverWriteResult = 0
                        OverWriteWin.ShowDialog()
                    Case 1
                        pintOverWriteResult = 1
                    Case 2
                        '更新日時比較へ移行してコピー
                        Dim SFDT As Date = pclsFS.GetFileInfo(pstrRunPath & "\" & psttSetup.Files(intFile).Filename, FSCls.GFIII.LastWriteTime) ''コピー元の更新日時
                        Dim DFDT As Date = pclsFS.GetFileInfo(strPath1 & "\" & psttSetup.Files(intFile).Filename, FSCls.GFIII.LastWriteTime) 'コピー先の更新日時
                        ' DateDiff returns destination time minus source time in seconds; with
                        ' source 10:00:00 and destination 09:59:30 the result is -30, so the file
                        ' is overwritten.
                        Dim SSec As Double = DateDiff(DateInterval.Second, SFDT, DFDT)   'コピー元とコピー先の時間差を秒数で保存
                        If SSec >= 0 Then
                            pintOverWriteResult = 2 '時間が同じか、コピー先の時間が新しければとりあえず無視状態
                        Else
                            pintOverWriteResult = 1                               '時間が古ければコピーを行う
                        End If
                End Select
            Else
                pintOverWriteResult = 0
            End If
            ' フラグより処理分け（上書きOKフラグより）
            Select Case pintOverWriteResult
                Case 0
                    'コピー
                    If pobjMF.FileCopy(psttSetup.Files(intFile).Filename, pstrRunPath, strPath1, False) = False Then
                        'コピーできず　終了
                        strErrMsg = ""
                        strErrMsg = "　インストールファイルの" & vbCrLf
                        strErrMsg = strErrMsg & psttSetup.Files(intFile).Filename & vbCrLf
                        strErrMsg = strErrMsg & "を指定フォルダにコピーしようとして失敗しました。" & vbCrLf
                        MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    Else
                        'コピーログ
                        strLogString = "COPYFILE," & strPath1 & "\" & psttSetup.Files(intFile).Filename
                        InfoLog(strLogString)
                    End If
                Case 1
                    '上書きコピー
                    If pobjMF.FileCopy(psttSetup.Files(intFile).Filename, pstrRunPath, strPath1, True) = False Then
                        'コピーできず　終了
                        strErrMsg = ""
                        strErrMsg = "　インストールファイルの" & vbCrLf
                        strErrMsg = strErrMsg & psttSetup.Files(intFile).Filename & vbCrLf
                        strErrMsg = strErrMsg & "を指定フォルダにコピーしようとして失敗しました。" & vbCrLf
                        MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    Else
                        '上書きコピーログ
                        strLogString = "OVERWRITE," & strPath1 & "\" & psttSetup.Files(intFile).Filename
                        InfoLog(strLogString)
                    End If
                ' A skipped file is still counted toward progress below, using the size of the
                ' file already in place.
                Case 2
                    '処理無し
                    strLogString = "COPYCANCEL," & strPath1 & "\" & psttSetup.Files(intFile).Filename
                    InfoLog(strLogString)
                Case 3
                    intBackupNo = 0
                    strTmpStr1 = ""
                    ' InStrRev finds the last dot, so "a.b.dll" gives the base "a.b" and a name
                    ' with no dot is used whole.
                    intTmpVal = InStrRev(psttSetup.Files(intFile).Filename, ".")
                    If intTmpVal <> 0 Then
                        strTmpStr2 = Strings.Left(psttSetup.Files(intFile).Filename, intTmpVal - 1)
                    Else
                        strTmpStr2 = psttSetup.Files(intFile).Filename
                    End If
                    ' Picks the first free backup name: for "app.dll" it tries app.org, then
                    ' app.org1, app.org2 and so on until CheckFile reports no such file.
                    Do
                        If intBackupNo = 0 Then
                            strTmpStr1 = strTmpStr2 & ".org"
                            If pclsFS.CheckFile(strPath1 & "\" & strTmpStr1) = False Then
                                Exit Do
                            End If
                        Else
                            strTmpStr1 = strTmpStr2 & ".org" & CStr(intBackupNo)
                            If pclsFS.CheckFile(strPath1 & "\" & strTmpStr1) = False Then
                                Exit Do
                            End If
                        End If
                        intBackupNo = intBackupNo + 1
                    Loop
                    ' Rename gets the full path of the existing file but only the new file name,
                    ' so the backup stays in the same folder.
                    If pclsFS.Rename(strPath1 & "\" & psttSetup.Files(intFile).Filename, strTmpStr1) = False Then
                        strErrMsg = ""
                        strErrMsg = "　指定ファイルのバックアップができませんでした。" & vbCrLf
                        MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    Else
                        ' The log line keeps both the original path and the backup name, so the
                        ' original can be matched with its backup later.
                        strLogString = "BACKUPFILE," & strPath1 & "\" & psttSetup.Files(intFile).Filename & "," & strTmpStr1
                        InfoLog(strLogString)
                    End If
                    'コピー
                    If pobjMF.FileCopy(psttSetup.Files(intFile).Filename, pstrRunPath, strPath1, False) = False Then
                        'コピーできず　終了
                        strErrMsg = ""
                        strErrMsg = "　インストールファイルの" & vbCrLf
                        strErrMsg = strErrMsg & psttSetup.Files(intFile).Filename & vbCrLf
                        strErrMsg = strErrMsg & "を指定フォルダにコピーしようとして失敗しました。" & vbCrLf
                        MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    Else    'コピーログ
                        strLogString = "COPYFILE," & strPath1 & "\" & psttSetup.Files(intFile).Filename
                        InfoLog(strLogString)
                    End If
            End Select
            ' 終盤処理
            intCopiedSize = intCopiedSize + FileLen(strPath1 & "\" & psttSetup.Files(intFile).Filename)

            ' Assigning a value above Maximum throws, for example when installed files total more
            ' than pintAllFileSize, so errors are ignored for this one line and the handler is
            ' restored right after.
            On Error Resume Next
            PB.Value = intCopiedSize
            On Error GoTo CopyTimer_Tick_Error
            PB.Refresh()
            My.Application.DoEvents()
        Next
        ' ファイル分回しここまで
        PB.Value = PB.Maximum
        PB.Refresh()
        My.Application.DoEvents()

        ' From here on the status appears in MainWin's InfoLabel and the copy window is hidden.
        Me.Hide()
        MainWin.Activate()
        My.Application.DoEvents()
        'レジストリにデータ入れる 
        strPath3 = ""
        objRS = New System.Runtime.InteropServices.RegistrationServices
        MainWin.InfoLabel.Text = "インストールファイル情報を設定しています..."
        My.Application.DoEvents()
        For intFile = 1 To MAXSETUPFILES
            ' Cancel is checked once per entry. Yes stops the install as failed; No clears the
            ' flag and registration continues.
            If mbolCancelFlg = True Then
                strErrMsg = ""
                strErrMsg = strErrMsg & "　インストール処理が完了していません。" & vbCrLf & vbCrLf
                strErrMsg = strErrMsg & "　本当にインストール処理を途中でキャンセルしてよろしいですか？"
                Select Case MsgBox(strErrMsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, MainWin.Text)
                    Case MsgBoxResult.Yes
                        '関数からの脱出
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    Case MsgBoxResult.No
                        mbolCancelFlg = False
                End Select
            End If
            ' Same end-of-list rule as the copy loop, and the install path is converted again the
            ' same way, so both loops resolve the same folders.
            If psttSetup.Files(intFile).Filename = "" Then
                Exit For
            End If
            ' ファイル情報からパス情報設定
            strPath1 = ConvMacro(psttSetup.Files(intFile).InstallPath)

            'レジストリ設定
            '     レジストリ関係
            If psttSetup.Files(intFile).RegFlg = 1 Then
                strPath3 = strPath1 & "\" & psttSetup.Files(intFile).Filename
                ' RegFlg 1 registers through the copy of pstrMyFilename placed in pstrSetupPath,
                ' so that copy must exist.
                strPath2 = pstrSetupPath & "\" & pstrMyFilename
                '　存在チェック
                If pclsFS.CheckFile(strPath2) = False Then
                    ' なければエラー表示して終わり
                    strErrMsg = ""
                    strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & vbCrLf
                    strErrMsg = strErrMsg & "をレジストリに登録するためにのツールが見つかりません。" & vbCrLf & vbCrLf
                    strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & " はレジストリに登録できません。"
                    MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                    pbolCopyResult = False
                    Me.Close()
                    Exit Sub
                End If
                '　処理実行
                pobjMF.ShellEx(strPath2, " /asmreg " & Chr(34) & strPath3 & Chr(34), MyFunction.SHEX.shexWSNormal, True, 0)
                ' レジストリ処理がおわってログテキスト生成されるまで待機
                Do While 1
                    ' ログ存在チェック
                    If pclsFS.CheckFile(pstrTempFolder & "\asmreg.log") = True Then
                        'ログファイル内容取得
                        strInfo = pclsFS.TextFileReadAll(pstrTempFolder & "\asmreg.log", FSCls.FILEENCODETYPE.SHIFTJIS)
                        ' The wait ends only once the log exists and is not empty, so a log that
                        ' is still being written is not read early; DoEvents keeps the window
                        ' responsive meanwhile.
                        If Len(strInfo) Then
                            ' The log is deleted at once, so the next registration waits for a new
                            ' log instead of reading this one.
                            pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                            Exit Do
                        End If
                    End If
                    My.Application.DoEvents()
                Loop
                ' ログテキスト分割
                strList = Split(strInfo, vbCrLf)
                Select Case strList(0)
                    Case "FALSE:NOT DELETELOG"
                        'ASMREG.exeでログ削除に失敗
                        strErrMsg = ""
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & vbCrLf
                        strErrMsg = strErrMsg & "をレジストリに登録する為のツールでエラーが発生しました。" & vbCrLf & vbCrLf
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & " はレジストリに登録できませんでした。"
                        MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    Case "FALSE:NOT CCLINE(1)"
                        'ASMREG.exeでコマンドライン0
                        'もしくはエラーコード1を返した。
                        strErrMsg = ""
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & vbCrLf
                        strErrMsg = strErrMsg & "をレジストリに登録する為のツールがコマンドラインを解釈できませんでした。" & vbCrLf & vbCrLf
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & " はレジストリに登録できませんでした。"
                        MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    Case "FALSE:NOT ASMFILE"
                        'ASMREG.exeでASM存在せず
                        strErrMsg = ""
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & vbCrLf
                        strErrMsg = strErrMsg & "をレジストリに登録する為のツールがレジストリに登録するファイルを見つけることができませんでした。" & vbCrLf & vbCrLf
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & " はレジストリに登録できませんでした。"
                        MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    Case "FALSE:NOT ASMLOAD"
                        'ASMREGでASMロード失敗
                        strErrMsg = ""
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & vbCrLf
                        strErrMsg = strErrMsg & "をレジストリに登録する為のツールが " & psttSetup.Files(intFile).Filename & " をロードすることができませんでした。" & vbCrLf & vbCrLf
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & " はレジストリに登録できませんでした。"
                        MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub

                    Case "FALSE:NOT REG"
                        'レジストリ登録失敗
                        strErrMsg = ""
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & " はレジストリに登録できませんでした。"
                        MsgBox(strErrMsg, MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    Case "TRUE:"
                        '成功
                        strErrMsg = ""
                        strErrMsg = strErrMsg & "　" & psttSetup.Files(intFile).Filename & " をレジストリに登録しました。"
                        ' Success here does not set the final result; only the assignment after
                        ' the loop marks the whole install as done.
                        pbolCopyResult = False
                        strLogString = "REGASM," & strPath1 & "\" & psttSetup.Files(intFile).Filename
                        InfoLog(strLogString)
                End Select
                ' x64の場合はx64用も実行
                If pbolX64Flg = True Then
                    ' パスの設定
                    strPath2 = pstrAsmReg32Path
                    '　存在チェック
                    If pclsFS.CheckFile(strPath2) = False Then
                    Else
                        '　処理実行
                        pobjMF.ShellEx(strPath2, " /asmreg " & Chr(34) & strPath3 & Chr(34), MyFunction.SHEX.shexWSNormal, True, 0)
                        ' レジストリ処理がおわってログテキスト生成されるまで待機
                        Do While 1
                            ' ログ存在チェック
                            If pclsFS.CheckFile(pstrTempFolder & "\asmreg.log") = True Then
                                ' For the second registration, the log is deleted as soon as it
                                ' appears without being read, so its result is not checked; a
                                ' missing pstrAsmReg32Path is passed over silently.
                                pclsFS.DeleteFile(pstrTempFolder & "\asmreg.log", FSCls.FILEDELETEMODE.NoMessage)
                                Exit Do
                            End If
                            My.Application.DoEvents()
                        Loop
                    End If
                End If
            ElseIf psttSetup.Files(intFile).RegFlg = 2 Then
                ' RegFlg 2 runs regsvr32 silently from the system folder and again from
                ' Windows\SysWOW64, each only if that regsvr32.exe exists.
                strPath3 = strPath1 & "\" & psttSetup.Files(intFile).Filename
                strTmpStr1 = ""
                ' COMの登録
                strSysFolder = pobjMF.GetSystemFolder
                strPath2 = strSysFolder & "\regsvr32.exe"
                '　存在チェック
                If pclsFS.CheckFile(strPath2) = True Then
                    '登録
                    '　処理実行
                    pobjMF.ShellEx(strPath2, " /s " & Chr(34) & strPath3 & Chr(34), MyFunction.SHEX.shexWSHidden, True, 0)
                End If
                strTmpStr1 = pobjMF.GetWindowsFolder
                strSysFolder = strTmpStr1 & "\SysWOW64"
                strPath2 = strSysFolder & "\regsvr32.exe"
                '　存在チェック
                If pclsFS.CheckFile(strPath2) = True Then
                    '登録
                    '　処理実行
                    pobjMF.ShellEx(strPath2, " /s " & Chr(34) & strPath3 & Chr(34), MyFunction.SHEX.shexWSHidden, True, 0)
                End If
                ' REGCOM is logged even if neither regsvr32.exe was found.
                strLogString = "REGCOM," & strPath1 & "\" & psttSetup.Files(intFile).Filename
                InfoLog(strLogString)
            End If
        Next
        MainWin.InfoLabel.Text = "レジストリ情報の設定を行っています..."
        My.Application.DoEvents()
        ' Reached only after every entry has been copied and registered without an early exit.
        pbolCopyResult = True
        Me.Close()
        Exit Sub

CopyTimer_Tick_Error:
        ' One generic message covers any runtime error raised inside CopyTimer_Tick outside the
        ' Resume Next line.
        MsgBox("　インストールプログラムでエラーが発生しました。", MsgBoxStyle.Critical, MainWin.Text)
        pbolCopyResult = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Only raises the flag; the loop in CopyTimer_Tick decides whether to stop after asking the
    ''' user.
    ''' </summary>
    Private Sub CancelKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey.Click
        mbolCancelFlg = True
    End Sub
End Class
