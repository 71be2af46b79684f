' Exposes a COM-visible class through which the calling editor opens the print preview, layout
' editing, version check, about, setup and publisher dialogs. The window-showing entry points
' first store the caller's print dialog handle in shared state, then show their dialog and call
' ReleaseObject(0) before returning. Preview and edit also load configuration and the active print
' template into the shared template object. They lock the calling editor window while their modal
' form is open and unlock it on both the normal and the error path. Failures go to the log through
' pobjMF, and the main entry points also keep a message for the ErrorMessage property.
Option Explicit On
Imports System.Windows.Forms

<ComClass(MainCls.ClassId, MainCls.InterfaceId, MainCls.EventsId)> _
Public Class MainCls
#Region "定数宣言"
    ''' <summary>
    ''' Fixed GUIDs for the ComClass attribute, so the class, its interface and its event interface
    ''' keep the same COM identities each time the project is built.
    ''' </summary>
    Public Const ClassId As String = "99d74921-49d8-49e3-a013-f9ec40a1d12a"
    Public Const InterfaceId As String = "f09b8121-c212-41b3-ae54-41964aabe1cd"
    Public Const EventsId As String = "733ab49e-e454-403a-b5dd-01e75bce371a"
#End Region
#Region "ErrorMessage関係変数宣言"
    Private mstrErrorMessage As String                          'エラーメッセージ用文字列
#End Region
#Region "コンストラクタ"
    ''' <summary>
    ''' Main() runs before anything else, so the shared objects used below (pobjMF and the registry
    ''' helper) are in place before the API object is created and the log is written.
    ''' </summary>
    Public Sub New()
        Call Main()
        ' From here on errors are skipped rather than raised, so a failed CreateObject is seen
        ' only through the Err.Number check right after it, and the constructor still completes.
        On Error Resume Next
        Dim strRegist As String = ""

        '秀丸起動用ライブラリをロード
        pobjHMAPI = CreateObject("HidemaruApi.HidemaruApi.1")
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            ' The DLL named in the message follows the bitness of the current process.
            If pobjMF.IsX64() Then
                strRegist = "　HidemaruApi64.dllがロードできませんでした。" & vbCrLf
            Else
                strRegist = "　HidemaruApi.dllがロードできませんでした。" & vbCrLf
            End If
            strRegist = strRegist & "　レジストリへの登録が正常に行えていない可能性があります。" & vbCrLf
            strRegist = strRegist & "　秀丸パブリッシャーの再インストールを行うと改善するかもしれません。" & vbCrLf
            MsgBox(strRegist, MsgBoxStyle.Critical, pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileDescription))
        End If
        pobjMF.InfoErrorLog("MC:New(INIT OK)")

        ' Logs the process bitness together with the registered server path, so a failed load can
        ' be matched against the DLL the registry points to.
        pobjMF.InfoErrorLog("MC:New(INIT(" & pobjMF.IsX64() & ":" & HidemaruApiPath() & "))")
    End Sub
#End Region
#Region "ファンクション：HidemaruApiPath"
    ''' <summary>
    ''' Reads the default value of the InprocServer32 subkey for this CLSID under HKEY_CLASSES_ROOT,
    ''' which holds the file path of the registered in-process COM server. It leaves the shared
    ''' registry helper pointing at that key.
    ''' </summary>
    Public Function HidemaruApiPath() As String
        Dim strPath As String = ""
        pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CLASSES_ROOT
        pclsREG.SubKey = "CLSID\{3790E08E-DA26-41E2-B6B7-A2C2DED41C2F}\InprocServer32"
        pclsREG.GetValue("", "", strPath)
        Return strPath
    End Function
#End Region
#Region "ファンクション：パブリッシャーバージョンチェック"
    Public Function CheckVersion(ByVal ParentHwnd As Long) As Long
        Dim strMessage As String = "最新バージョンの確認のために、wscript.exeがインターネットにアクセスします。"
        Dim strScript As String
        Dim strTitle As String
        ' The description doubles as the first script argument. The next three pieces are joined
        ' without separators, so version parts 1, 2 and 3 give the single quoted argument "123",
        ' followed by the quoted download page address.
        strTitle = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileDescription)
        'パブリッシャーバージョン確認スクリプト起動
        strScript = """" & strTitle & """ " _
                    & """" & pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMajor) _
                    & pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMinor) _
                    & pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerBuild) & """ " _
                    & """http://publisher.example/software/valtebex.html#download"""
        ' The OK/Cancel box carries a help button bound to a topic in the HTML help file.
        Select Case MessageBox.Show(strMessage, strTitle, _
                                    MessageBoxButtons.OKCancel, _
                                    MessageBoxIcon.Information, _
                                    MessageBoxDefaultButton.Button1, _
                                    DirectCast(0, MessageBoxOptions), _
                                    pstrHTMLHelpPath, _
                                    HelpNavigator.Topic, _
                                    "html/HELPC_VC.html")
            Case DialogResult.OK
                ' In beta builds, a fourth quoted argument "True" is appended after the page
                ' address.
                If pbolBetaFlg Then
                    strScript = strScript & " ""True"""
                End If
                ' Starts the version-check script with the built argument string and returns 1
                ' straight away.
                pobjMF.ShellEx(pstrVCScriptPath, strScript, MyFunction.SHEX.shexWSNormal, False, 0)
                Return 1
            Case DialogResult.Cancel
                Return 2
            ' Any result other than OK, including a closed box, is treated like Cancel and returns
            ' 2.
            Case Else
                Return 2
        End Select
    End Function
#End Region
#Region "ファンクション：cPageOrderLayoutから開き方を設定する"
    ''' <summary>
    ''' Copies the page count and layout modes into the shared book object and runs its page-order
    ''' calculation, reporting success only if that calculation succeeds.
    ''' </summary>
    Public Function SetCustomPageOrderParam(ByVal TotalPages As Long, _
                              Optional ByVal CalcMode As Long = 0, _
                              Optional ByVal OpenMode As Long = 0, _
                              Optional ByVal CoverMode As Boolean = False) As Boolean

        ' A count of 0 or less returns False before pclsBook is touched, so its previous settings
        ' stay as they were.
        If TotalPages <= 0 Then Return False
        With pclsBook
            .AllPageCount = TotalPages
            .CalcMode = CalcMode
            .OpenMode = OpenMode

            .Cover = CoverMode
            If .CalcPageOrder() = False Then Return False
        End With
        Return True
    End Function
#End Region
#Region "ファンクション：編集用ウィンドウ表示"
    Public Function ShowEdit(ByVal Hm_Hwnd As Integer) As Integer
        Dim FromHWND As Integer
        Dim strWork As String
        Dim strPHT As String
        Dim TargetHwnd As Integer
        Dim bolLocked As Boolean
        ' Every failure below jumps to B_ERROR1. That handler shows the message, undoes the editor
        ' lock if one was taken, and returns the current pamActionMode.
        On Error GoTo B_ERROR1
        pobjMF.InfoErrorLog("MC:ShowEdit(CHECK1)")
        CheckTemplateFolder(True)
        Cursor.Current = Cursors.WaitCursor
        ' Cleared on each call, so ErrorMessage only reflects this call.
        mstrErrorMessage = ""
        strWork = "MC.SE(" & Hm_Hwnd & ")"
        '呼び出し元生成
        pintPrevShowMode = PSM.SHOWMODE_EDIT
        '計算開始用テンプレートをゲット
        strPHT = pobjPRINTER.GetStartHPT
        ' An empty template name ends the call before the editor is locked.
        If strPHT = "" Then
            mstrErrorMessage = "アクティブな印刷テンプレート名が取得できませんでした。"
            GoTo B_ERROR1
        End If
        '呼び出し元をゲット
        If Hm_Hwnd = 0 Then
            mstrErrorMessage = "呼び出し元が不明です。"
            GoTo B_ERROR1
        End If
        '印刷ヒエラルキーを取得
        pintPrintDlgHwnd = pobjHM.GetPrintDlgHwnd(Hm_Hwnd)
        ' In debug mode the editor is never locked, and bolLocked stays False, so the error path
        ' skips the unlock.
        If pbolDebugFlg = False Then '通常時
            pintHidemaruHwnd = Hm_Hwnd
            If pobjHM.HidemaruLock(pintHidemaruHwnd, HidemaruCls.HLLM.Locked) = False Then
                mstrErrorMessage = "秀丸エディタをロックすることができませんでした。"
                GoTo B_ERROR1
            End If
            bolLocked = True
        End If
        '必要なデータを読み込む
        Call LoadConfig()
        ' The template path is the template folder, the name and ".hpt"; for example, folder C:\T
        ' and name A4 give C:\T\A4.hpt.
        pobjHM.PrintTemplateName = strPHT
        pobjHM.PrintTemplate = pstrTemplatePath & "\" & strPHT & ".hpt"
        pobjHPT.ActiveBufferIndex = 0
        Call pobjHPT.LoadHPT(pobjHM.PrintTemplate, HPTCls.HPTREADMODE.ORIGINAL)
        Call pobjHPT.MakeDammyHPT()
        Cursor.Current = Cursors.Default
        '印刷プレビューウィンドウの表示
        pfrmPrevWin = Nothing
        pfrmPrevWin = New PrevWin
        pfrmPrevWin.ShowDialog()
        '終了していろいろ後処理
        Call DeleteTempFileAll()
        ' Cleared before unlocking, so if the unlock fails, B_ERROR1 does not try to unlock a
        ' second time.
        bolLocked = False
        If pobjHM.HidemaruLock(pintHidemaruHwnd, HidemaruCls.HLLM.UnLocked) = False Then
            mstrErrorMessage = "秀丸エディタを開放することができませんでした。"
            GoTo B_ERROR1
        End If
        ' In change mode, a left button down and up pair is posted to the window captioned
        ' "プレビュー". Its search starts from the print dialog if one was found, or else from the
        ' editor's last active popup. The call then returns 0 instead of the action mode.
        If pamActionMode = PWAM.CHANGEMODE Then '秀丸に送る情報に切り替えるかどうか
            Application.DoEvents()
            If pintPrintDlgHwnd = 0 Then
                FromHWND = GetLastActivePopup(Hm_Hwnd)
            Else
                FromHWND = pintPrintDlgHwnd
            End If
            TargetHwnd = pobjMF.GetWindowHwnd(FromHWND, "プレビュー")
            FromHWND = PostMessage(TargetHwnd, WM_LBUTTONDOWN, 1, &HA0032)
            FromHWND = PostMessage(TargetHwnd, WM_LBUTTONUP, 0, &HA0032)
            Call ReleaseObject(0)
            Return 0
        Else
            Call ReleaseObject(0)
            Return pamActionMode
        End If
B_ERROR1:
        pobjMF.InfoErrorLog("MC:ShowEdit(CHECK-ERROR)")
        Cursor.Current = Cursors.Default
        ' A message set by one of the checks above takes priority over the runtime error text.
        If Len(mstrErrorMessage) = 0 Then mstrErrorMessage = Err.Description
        pobjMF.InfoErrorLog(strWork & " " & Err.Number & " : " & Err.Description)
        MsgBox(mstrErrorMessage, MsgBoxStyle.Critical, pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileDescription))
        If bolLocked Then pobjHM.HidemaruLock(pintHidemaruHwnd, HidemaruCls.HLLM.UnLocked)
        Call ReleaseObject(0)
        Return pamActionMode
    End Function
#End Region
#Region "ファンクション：印刷プレビュー表示用"
    ''' <summary>
    ''' Follows the same steps as ShowEdit but records SHOWMODE_PREV, adds numbered log checkpoints,
    ''' and in change mode clicks the window captioned "レイアウト編集" instead.
    ''' </summary>
    Public Function ShowPreview(ByVal HM_Hwnd As Integer) As Integer
        Dim FromHWND As Integer
        Dim TargetHwnd As Integer
        Dim strPHT As String
        Dim strWork As String = "MainCls.ShowPreview"
        Dim bolLocked As Boolean

        ' This first checkpoint is logged before the error handler is installed.
        pobjMF.InfoErrorLog("MC:SP(CHECK1)")
        On Error GoTo B_ERROR1
        CheckTemplateFolder(True)
        Cursor.Current = Cursors.WaitCursor
        mstrErrorMessage = ""
        pintPrevShowMode = PSM.SHOWMODE_PREV
        '計算開始用テンプレートをゲット
        strPHT = pobjPRINTER.GetStartHPT
        If strPHT = "" Then
            mstrErrorMessage = "アクティブな印刷テンプレート名が取得できませんでした。"
            GoTo B_ERROR1
        End If
        pobjMF.InfoErrorLog("MC:SP(CHECK2)")
        '呼び出し元をゲット
        If HM_Hwnd = 0 Then
            mstrErrorMessage = "呼び出し元が不明です。"
            GoTo B_ERROR1
        End If
        '印刷ヒエラルキーを取得
        pintPrintDlgHwnd = pobjHM.GetPrintDlgHwnd(HM_Hwnd)
        pobjMF.InfoErrorLog("MC:SP(CHECK3)")

        If pbolDebugFlg = False Then '通常時
            pintHidemaruHwnd = HM_Hwnd
            pobjMF.InfoErrorLog("MC:SP(CHECK3-1)")
            If pobjHM.HidemaruLock(pintHidemaruHwnd, HidemaruCls.HLLM.Locked) = False Then
                pobjMF.InfoErrorLog("MC:SP(CHECK3(ERROR))")
                mstrErrorMessage = "秀丸エディタをロックすることができませんでした。"
                GoTo B_ERROR1
            End If
            bolLocked = True
            pobjMF.InfoErrorLog("MC:SP(CHECK3-2)")
        End If

        pobjMF.InfoErrorLog("MC:SP(CHECK4)")

        '必要なデータを読み込む
        Call LoadConfig()

        pobjMF.InfoErrorLog("MC:SP(CHECK5)")

        pobjHM.PrintTemplateName = strPHT
        pobjHM.PrintTemplate = pstrTemplatePath & "\" & strPHT & ".hpt"
        pobjHPT.ActiveBufferIndex = 0

        pobjMF.InfoErrorLog("MC:SP(CHECK6)")

        Call pobjHPT.LoadHPT(pobjHM.PrintTemplate, HPTCls.HPTREADMODE.ORIGINAL)

        pobjMF.InfoErrorLog("MC:SP(CHECK7)")

        Call pobjHPT.MakeDammyHPT()

        pobjMF.InfoErrorLog("MC:SP(CHECK8)")

        Cursor.Current = Cursors.Default

        pobjMF.InfoErrorLog("MC:SP(CHECK9)")
        '印刷プレビューウィンドウの表示
        pfrmPrevWin = Nothing
        pfrmPrevWin = New PrevWin
        pfrmPrevWin.ShowDialog()

        pobjMF.InfoErrorLog("MC:SP(CHECK10)")

        '終了していろいろ後処理
        Call DeleteTempFileAll()
        pobjMF.InfoErrorLog("MC:SP(CHECK11)")
        ' Cleared before the unlock for the same reason as in ShowEdit.
        bolLocked = False
        If pobjHM.HidemaruLock(pintHidemaruHwnd, HidemaruCls.HLLM.UnLocked) = False Then
            mstrErrorMessage = "秀丸エディタを開放することができませんでした。"
            GoTo B_ERROR1
        End If
        pobjMF.InfoErrorLog("MC:SP(CHECK12)")
        If pamActionMode = PWAM.CHANGEMODE Then '秀丸に送る情報に切り替えるかどうか
            Application.DoEvents()
            If pintPrintDlgHwnd = 0 Then
                FromHWND = GetLastActivePopup(HM_Hwnd)
            Else
                FromHWND = pintPrintDlgHwnd
            End If
            TargetHwnd = pobjMF.GetWindowHwnd(FromHWND, "レイアウト編集")
            FromHWND = PostMessage(TargetHwnd, WM_LBUTTONDOWN, 1, &HA0032)
            FromHWND = PostMessage(TargetHwnd, WM_LBUTTONUP, 0, &HA0032)
            Call ReleaseObject(0)
            Return 0
        Else
            Call ReleaseObject(0)
            Return pamActionMode
        End If
' Unlike ShowEdit's handler, this one logs the final message text rather than Err.Description.
B_ERROR1:
        Cursor.Current = Cursors.Default
        If Len(mstrErrorMessage) = 0 Then mstrErrorMessage = Err.Description
        pobjMF.InfoErrorLog(strWork & " " & Err.Number & " : " & mstrErrorMessage)
        MsgBox(mstrErrorMessage, MsgBoxStyle.Critical, pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileDescription))
        If bolLocked Then pobjHM.HidemaruLock(pintHidemaruHwnd, HidemaruCls.HLLM.UnLocked)
        Call ReleaseObject(0)
        Return pamActionMode
    End Function
#End Region
#Region "ファンクション：バージョン情報表示と自動チェック用"
    ''' <summary>
    ''' Shows the about window modally and returns True once it closes. The print dialog handle is
    ''' stored first so the shared state matches the other entry points.
    ''' </summary>
    Public Function About(ByVal HM_Hwnd As Integer) As Boolean
        Dim objAbout As AboutWin
        objAbout = New AboutWin()
        On Error GoTo B_ERROR0
        '印刷ヒエラルキーをまず取得
        pintPrintDlgHwnd = pobjHM.GetPrintDlgHwnd(HM_Hwnd)
        objAbout.ShowDialog()
        pintOwnerHwnd = HM_Hwnd
        Call ReleaseObject(0)
        Return True
B_ERROR0:
        Dim strWork As String = "MainCls:About"
        pobjMF.InfoErrorLog(strWork & "(" & Err.Number & ":" & Err.Description & ")")

    End Function
#End Region
#Region "プロパティ：バージョン取得用"
    ''' <summary>
    ''' Joins the major, minor and build parts as text and converts the result; parts 1, 2 and 3
    ''' give 123.
    ''' </summary>
    Public ReadOnly Property Version() As Integer
        Get
            Dim strVer As String
            strVer = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMajor) & _
                        pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMinor) & _
                pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerBuild)
            Dim pinVer As Integer
            pinVer = CInt(strVer)
            Call ReleaseObject(0)
            Return pinVer
        End Get
    End Property
#End Region
#Region "ファンクション：ShowDialog"
    ''' <summary>
    ''' Accepts the call only when ParentHwnd's window class matches the editor's class name;
    ''' otherwise it returns -1 and sets ErrorMessage. It then uses the foreground window's class to
    ''' set pintOwnerApp and returns the result of PublisherDlg.
    ''' </summary>
    Public Function ShowDialog(ByVal ParentHwnd As Integer) As Integer
        Dim ActiveHwnd As Integer
        Dim TopHwnd As Integer
        Dim strWork As String
        Dim retValue As Integer
        Dim chrName As String
        Dim lngName As Integer
        On Error GoTo B_ERROR0
        '印刷ヒエラルキーをまず取得
        pintPrintDlgHwnd = pobjHM.GetPrintDlgHwnd(ParentHwnd)

        CheckTemplateFolder(True)
        Cursor.Current = Cursors.WaitCursor
        mstrErrorMessage = ""
        'ホワイトボードなのか秀丸ライブラリなのかを判断する--START
        ActiveHwnd = ParentHwnd
        ' A 129-character buffer is passed with its full length. GetClassName returns the number
        ' of characters copied, or 0 on failure.
        chrName = Space(129)            '文字列は１２８文字まで
        lngName = GetClassName(ActiveHwnd, chrName, Len(chrName))
        If lngName = 0 Then
            mstrErrorMessage = "呼び出し元が不明です。"
            Call ReleaseObject(0)
            Return -1
        End If
        ' Trims the buffer to the returned length, dropping the padding spaces.
        strWork = Left(chrName, lngName)
        If LCase(strWork) <> "hidemaru32class" Then
            mstrErrorMessage = "呼び出し元が許可されたアプリケーションではありません。"
            Call ReleaseObject(0)
            Return -1
        Else
            ' A missing active window counts as a disallowed caller, the same as a wrong class.
            TopHwnd = GetActiveWindow()
            If TopHwnd = 0 Then
                mstrErrorMessage = "呼び出し元が許可されたアプリケーションではありません。"
                Call ReleaseObject(0)
                Return -1
            Else
                chrName = Space(129)            '文字列は１２８文字まで
                lngName = GetClassName(TopHwnd, chrName, Len(chrName))
                If lngName = 0 Then
                    mstrErrorMessage = "呼び出し元が許可されたアプリケーションではありません。"
                    Call ReleaseObject(0)
                    Return -1
                Else
                    strWork = Left(chrName, lngName)
                    ' The comparison is case-insensitive. Only the second class name gives 2; the
                    ' editor class and any other class give 1.
                    Select Case LCase(strWork)
                        Case "hidemaru32class"
                            pintOwnerApp = 1
                        Case "turukameframe"
                            pintOwnerApp = 2
                        Case Else
                            pintOwnerApp = 1
                    End Select
                End If
            End If
        End If
        'ホワイトボードなのか秀丸ライブラリなのかを判断する--END
        Cursor.Current = Cursors.Default
        ' The publisher dialog is given ParentHwnd, not the active window handle, and its return
        ' value is passed straight back.
        retValue = pobjHMAPI.PublisherDlg(ActiveHwnd)
        Cursor.Current = Cursors.Default
        Call ReleaseObject(0)
        Cursor.Current = Cursors.Default
        Return retValue
B_ERROR0:
        Cursor.Current = Cursors.Default
        Dim strWork1 As String = "MainCls:ShowDialog"
        pobjMF.InfoErrorLog(strWork1 & "(" & Err.Number & ":" & Err.Description & ")")
    End Function
#End Region
#Region "ファンクション：設定表示用"
    ''' <summary>
    ''' Clears the shared cancel flag, shows the move window modally, and returns whatever that flag
    ''' holds once the window closes. PageIndex is not read here.
    ''' </summary>
    Public Function ShowSetup(ByVal HM_Hwnd As Integer, Optional ByVal PageIndex As Integer = 0) As Boolean
        Dim objFrmMove As frmMoveWin
        objFrmMove = New frmMoveWin()
        On Error GoTo B_ERROR0
        '印刷ヒエラルキーをまず取得
        pintPrintDlgHwnd = pobjHM.GetPrintDlgHwnd(HM_Hwnd)
        pbolMoveCancelFlg = False
        objFrmMove.ShowDialog()
        pintOwnerHwnd = HM_Hwnd
        Call ReleaseObject(0)
        objFrmMove = Nothing
        Return pbolMoveCancelFlg
B_ERROR0:
        Dim strWork As String = "MainCls:ShowSetup"
        pobjMF.InfoErrorLog(strWork & "(" & Err.Number & ":" & Err.Description & ")")

    End Function
#End Region
#Region "プロパティ：エラーメッセージを取得する"
    ''' <summary>
    ''' Holds the text set by ShowEdit, ShowPreview or ShowDialog; each of them resets it to empty
    ''' when it starts.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return mstrErrorMessage
        End Get
    End Property
#End Region
#Region "ファンクション：デバッグ用"
    Public Sub TestFunction()
    End Sub
#End Region
End Class
