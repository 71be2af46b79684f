' Holds the program's shared state and the routines that drive the preview window pfrmPrevWin.
' Main runs first: it fixes the temp folder and error log, records paths and the version in the
' registry, resolves the template folder through CheckTemplateFolder and deletes stale temp files.
' For the preview, SetToolbar must build the toolbar before SetStatusbar copies its page box.
' ResizePaperSize then scales the paper from the zoom combo and, through ResetPaperPos,
' RemoveMarginLine and ShowBoxLine, places scroll bars, margin marks and the selection frame.
' Shortcuts are stored as a key code plus a modifier sum, which MakeMaskKeyCode produces and
' MakeKeyChr renders for tooltips.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Constants

Module MainCode

    ''' <summary>
    ''' Form references shared by every routine here. Most routines in this module read or resize
    ''' pfrmPrevWin directly, so it must be assigned before SetToolbar, SetStatusbar,
    ''' ResizePaperSize or ShowBoxLine run.
    ''' </summary>
    Public pfrmPrevWin As PrevWin
    Public pfrmBoxProWin As BoxProWin
    Public pfrmBodyProWin As BodyProWin
    Public pfrmKeyConfWin As KeyConfWin
    Public pfrmAddSelectWin As AddSelectWin
    Public pfrmSubBodyProWin As SubBodyProWin

    ''' <summary>
    ''' Service objects created once, when the module is first used, and shared by all callers.
    ''' pobjMF keeps its registry target in its RegTopKey and RegSection properties, so each caller
    ''' sets both again before every registry read or write.
    ''' </summary>
    Public pobjMF As New MyFunction
    Public pobjPRINTER As New PrinterCls
    Public pobjHM As New HidemaruCls
    Public pobjHPT As New HPTCls
    Public pFileCls As New FSCls
    Public pclsREG As New clsRegistory
    Public pclsBook As New clsBook
    Public pclsCONTROL As New clsControl

    ''' <summary>
    ''' pbolBetaFlg changes how Main compares the stored version with 400; this module never assigns
    ''' it.
    ''' </summary>
    Public pbolBetaFlg As Boolean                   'Beta用バージョン
    Public pstrBetaString As String                 'Betaパージョンの文字列
    Public pbolDebugFlg As Boolean                  'デバックモード
    Public pstrHTMLHelpPath As String               'HTMLヘルプのパス
    Public pstrHTMLHelpPopupPath As String          'HTMLヘルプのポップアップファイルのパス
    ''' <summary>
    ''' Set first in Main. The error log file, the temp EMF file name and the clean-up in
    ''' DeleteTempFileAll are all built on this folder.
    ''' </summary>
    Public pstrHMP_TempDir As String                'Tempディレクトリ
    Public pobjHMAPI As Object                      '秀丸エディタのAPIオブジェクト
    Public pintOwnerApp As Integer                  '連動しているアプリの種類
    Public pintOwnerHwnd As Integer                 '連動しているウィンドウのハンドル
    ''' <summary>
    ''' pstrTemplatePath and pstrMyPath are resolved together by CheckTemplateFolder; once a
    ''' template path is known, pstrMyPath is its parent folder.
    ''' </summary>
    Public pstrTemplatePath As String               '設定ファイルの格納パス(ROAMINGにある場合はそこになる)
    Public pstrMyPath As String                     'レジストリ格納パス
    ''' <summary>
    ''' Chooses which mode-specific buttons SetToolbar adds; left unassigned it holds 0, which is
    ''' SHOWMODE_PREV.
    ''' </summary>
    Public pintPrevShowMode As PSM                  'プレビューのモード
    ''' <summary>
    ''' Starts at -1 before any selection result is stored.
    ''' </summary>
    Public pintAddBoxResult As Integer = -1         'BOXの追加用の選択結果
    Public pstrVCScriptPath As String = ""

    Public pintHidemaruHwnd As Integer              '秀丸のウィンドウハンドル
    Public pintPreviewHWND As Integer               'プレビューウィンドウのハンドル

    ''' <summary>
    ''' Zoom factor written by ResizePaperSize, where 100% gives 1.0; RemoveMarginLine reads it to
    ''' scale the margin marks.
    ''' </summary>
    Public pdblViewRatio As Double                  '倍率
    Public pstrErrorMessage As String               'エラーメッセージ
    Public pintMargin As Integer                    'マージンすとっぷ幅
    ''' <summary>
    ''' Page range and current page, which SetToolbar fills from the device section's print-page
    ''' setting.
    ''' </summary>
    Public pintMinPage, pintMaxPage, pintAPage As Integer                    'プレビュー最小ページ、最大ページ、現在ページ
    Public ViewPar As Double
    Public pbolRefFlg As Boolean
    Public pbolPWKeyDownFlg As Boolean
    Public pbolMoveDialogFlg As Boolean
    Public pstrMoveResult As String
    Public pbolMoveCancelFlg As Boolean
    Public pintPaperDPI As Integer
    ''' <summary>
    ''' Shortcut keys, loaded by LoadConfig and turned into tooltip text by MakeKeyChr.
    ''' </summary>
    Public pconfKey As CONFIG
    ''' <summary>
    ''' Each action is a pair of a key code from the Keys enumeration and a modifier mask. In the
    ''' mask Shift is 1, Ctrl 2 and Alt 4, added together, so Ctrl+Shift is 3; MakeMaskKeyCode
    ''' returns values in the same encoding.
    ''' </summary>
    Public Structure CONFIG
        Dim Print As Integer        '印刷キー
        Dim PrintMask As Integer    '印刷マスク
        Dim PrePrint As Integer '印刷プレビューキー
        Dim PrePrintMask As Integer '印刷プレビューマスク
        Dim Undo As Integer '元に戻す
        Dim UndoMask As Integer '元に戻すマスク
        Dim Redo As Integer 'やり直す
        Dim RedoMask As Integer 'やり直すマスク
        Dim ChangeMode As Integer 'モード変更
        Dim ChangeModeMask As Integer 'モード変更マスク
    End Structure

    Public pamActionMode As PWAM
    Public Enum PWAM
        OKCLICK
        CANCELCLICK
        PREVIEWCLICK
        PRINTCLICK
        PREVPRINTCLICK
        CHANGEMODE
    End Enum

    Public Const FORMMARGIN As Integer = 12
    Public Const BUTTONHEIGHT = 21
    Public Const BUTTONWIDTH = 88

    Public Const OA_HM = 1
    Public Const OA_TK = 2

    ''' <summary>
    ''' Item names that act as keys into the toolbar and status bar item collections.
    ''' STPKEY_ORIENTTYPE names the label that shows the page count, which SetStatusbar builds and
    ''' ChangeStatusPagePanel rewrites.
    ''' </summary>
    Public Const TBIKEY_PAGENO = "PageNo"
    Public Const STPKEY_PRINTERNAME = "PrintName"
    Public Const STPKEY_PAPERNAME = "PaperName"
    Public Const STPKEY_ORIENTTYPE = "OriType"
    Public Const STPKEY_MOVEPOINT = "MovePoint"
    Public Const STPKEY_SELINDEX = "SelIndex"

    'レジストリ
    Public Const REG_BASEKEY = "Software\Evdeza\Valtebex"
    ''' <summary>
    ''' Registry subkeys under the current user. REG_CONF holds the paths, version, zoom and key
    ''' settings that this module reads and writes.
    ''' </summary>
    Public Const REG_STYLEKEY = "Software\Evdeza\Valtebex\Style"
    Public Const REG_CONF = "Software\Evdeza\Valtebex\Conf"
    Public Const REG_PRINTER = "Software\Evdeza\Valtebex\Printer"

    'ファイル拡張子
    Public Const HPT_EXT = ".hpt"
    'TBに対象するImageKey
    Public Const TBIMG_END = "TB_END"
    Public Const TBIMG_DELETE = "TB_DELETE"
    Public Const TBIMG_DOC = "TB_DOC"
    Public Const TBIMG_EDITMODE = "TB_EDITMODE"
    Public Const TBIMG_HELP = "TB_HELP"
    Public Const TBIMG_PREPRINT = "TB_PREPRINT"
    Public Const TBIMG_PREVMODE = "TB_PREVMODE"
    Public Const TBIMG_PRINT = "TB_PRINT"
    Public Const TBIMG_PROP = "TB_PROP"
    Public Const TBIMG_REDO = "TB_REDO"
    Public Const TBIMG_SETUP = "TB_SETUP"
    Public Const TBIMG_UNDO = "TB_UNDO"
    Public Const TBIMG_GOMI = "TB_GOMI"
    Public Const TBIMG_GOENDPAGE = "TB_GOENDPAGE"
    Public Const TBIMG_GOTOPPAGE = "TB_GOTOPPAGE"
    Public Const TBIMG_PREVPAGE = "TB_PREVPAGE"
    Public Const TBIMG_NEXTPAGE = "TB_NEXTPAGE"

    'TB用のキー
    'Nav
    Public Const TB_CLOSE_BUTTON = "TB_END"
    ''' <summary>
    ''' Each button name is the same string as the image key of its picture, so SetToolbar can give
    ''' a button one value for both Name and ImageKey. The delete button's name is the TB_GOMI
    ''' image, not TB_DELETE.
    ''' </summary>
    Public Const TB_PRINT_BUTTON = "TB_PRINT"
    Public Const TB_PREPRINT_BUTTON = "TB_PREPRINT"
    'Main
    Public Const TB_ADDBOX_BUTTON = "TB_DOC"
    Public Const TB_DELETE_BUTTON = "TB_GOMI"
    Public Const TB_PROP_BUTTON = "TB_PROP"
    Public Const TB_HELP_BUTTON = "TB_HELP"
    Public Const TB_SETUP_BUTTON = "TB_SETUP"
    Public Const TB_UNDO_BUTTON = "TB_UNDO"
    Public Const TB_REDO_BUTTON = "TB_REDO"
    Public Const TB_EDITMODE_BUTTON = "TB_EDITMODE"
    Public Const TB_PREVMODE_BUTTON = "TB_PREVMODE"
    'Page
    Public Const TB_PARLIST_COMBOBOX = "TB_PARLIST"
    ''' <summary>
    ''' The page controls have names with no matching image key, so SetToolbar takes their pictures
    ''' from the TBIMG page constants instead.
    ''' </summary>
    Public Const TB_PAGENO_TEXTBOX = "TB_PAGENO"
    Public Const TB_PAGEDOWN_BUTTON = "TB_PAGEDOWN"
    Public Const TB_PAGEUP_BUTTON = "TB_PAGEUP"
    Public Const TB_PAGETOP_BUTTON = "TB_PAGETOP"
    Public Const TB_PAGEEND_BUTTON = "TB_PAGEEND"

    'キー設定
    Public Const TB_KEY_COMBO = "Combo"
    Public Const TB_KEY_MODE = "ViewMode"

    'デフォルト設定
    Public Const MAX_PAR = 400      '最大倍率

    '--------- Win32API宣言 -----------------------------
    '
    '定数
    Public Enum PSM
        ''' <summary>
        ''' SHOWMODE_PREV is 0, so a mode that was never assigned produces the preview layout.
        ''' </summary>
        SHOWMODE_PREV = 0
        SHOWMODE_EDIT
    End Enum
    ''' <summary>
    ''' Tells ShowBoxLine whether to draw or clear the selection frame.
    ''' </summary>
    Public Enum SBLSM
        Show
        Hide
    End Enum

    'API

    Public Declare Function GetClassName Lib "user32.dll" _
            Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer

    '//アクティブなウィンドウのオブジェクトを取得する
    Public Declare Function GetActiveWindow Lib "user32" () As Integer
    Public Declare Function GetLastActivePopup Lib "user32" (ByVal hwndOwnder As Integer) As Integer

    '  // デバイスコンテキスト
    Public Declare Function GetDC Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function ReleaseDC Lib "user32" (ByVal hwnd As Integer, ByVal hDC As Integer) As Integer
    Public Declare Function CancelDC Lib "GDI32" (ByVal hDC As Long) As Integer
    Public Declare Function GetDeviceCaps Lib "GDI32" (ByVal hDC As Integer, ByVal nIndex As Integer) As Integer
    ''' <summary>
    ''' DC_ values are capability codes for the Win32 DeviceCapabilities call; the PHYSICAL and size
    ''' constants that follow are indexes for GetDeviceCaps.
    ''' </summary>
    Public Const DC_PAPERS = 2
    Public Const DC_BINS = 6
    Public Const DC_BINNAMES = 12
    Public Const DC_ENUMRESOLUTIONS = 13
    Public Const DC_PAPERNAMES = 16
    Public Const PHYSICALOFFSETX = 112  '印刷可能領域再左上位置
    Public Const PHYSICALOFFSETY = 113  '印刷可能領域再左上位置
    Public Const PHYSICALHEIGHT = 111   '印刷可能領域の高さ原点は左上でも可能
    Public Const PHYSICALWIDTH = 110    '印刷可能領域の幅原点は左上でも可能

    ' //論理接続された各種情報を量る
    Public Const HORZSIZE = 4       '水平幅Mm
    Public Const VERTSIZE = 6       '垂直幅Mm
    Public Const HORZRES = 8        '水平方向の幅pixel
    Public Const VERTRES = 10       '垂直方向の幅pixel
    Public Const BITSPIXEL = 12     '色数指定
    Public Const LOGPIXELSX = 88           'X方向パーインチの数
    Public Const LOGPIXELSY = 90            'Y方向パーインチの数
    '//拡張メタファイルを抹消する
    Public Declare Function DeleteEnhMetaFile Lib "GDI32" (ByVal hemf As Integer) As Integer
    '//メッセージをポストする
    Public Declare Function PostMessage Lib "user32" _
    Alias "PostMessageA" _
    (ByVal hwnd As Integer, _
     ByVal wMsg As Integer, _
     ByVal wParam As Integer, _
     ByVal lParam As Integer) _
     As Integer
    ''' <summary>
    ''' Message codes for PostMessage, which queues the message and returns without waiting for it
    ''' to be handled.
    ''' </summary>
    Public Const WM_LBUTTONDOWN = &H201
    Public Const WM_LBUTTONUP = &H202
    ''' <summary>
    ''' EnumWindows calls the callback once for each top-level window and stops as soon as the
    ''' callback returns zero; EnumWindowsProc below is written to that contract.
    ''' </summary>
    Public Declare Function EnumWindows Lib "user32" _
     (ByVal lpEnumFunc As EnumWindowsCallBack, ByVal lngParam As Integer) As Integer

    ''' <summary>
    ''' A delegate passed to EnumWindows must stay referenced for the whole enumeration, because the
    ''' runtime may collect an unreferenced delegate while native code still holds it.
    ''' </summary>
    Public Delegate Function EnumWindowsCallBack(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Integer
    Public Declare Function GetWindowText Lib "user32" _
    Alias "GetWindowTextA" (ByVal hwnd As Integer, _
    ByVal lpString As String, ByVal cch As Integer) As Integer

    ''' <summary>
    ''' SetParent returns the handle of the previous parent, or zero when it fails.
    ''' </summary>
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer


#Region "列挙ウィンドウのコールバック処理です。"

    '-------------------------------------------------------------------------------
    '・機能   : 列挙ウィンドウのコールバック処理です。
    '・機能説明 :
    '・返り値 : -1 (列挙継続)
    '           0 (列挙終了)
    '・備考   :
    '-------------------------------------------------------------------------------
    Public WinTitle As String()
    ''' <summary>
    ''' WinTitle and WinHwnd are parallel arrays filled by EnumWindowsProc, and WinTitleCount is the
    ''' next free index. Before an enumeration the caller must reset the count to 0 and give
    ''' WinTitle an initial array, because UBound fails on an unassigned array.
    ''' </summary>
    Public WinHwnd As Integer()
    Public WinTitleCount As Integer
    Public pintPrintDlgHwnd As Integer
    ''' <summary>
    ''' Records one window per call in the shared arrays. When WinTitleCount passes the upper bound,
    ''' ReDim Preserve grows both arrays by exactly one slot. Starting from a one-slot array, five
    ''' windows leave the count at 5 and the upper bound at 4.
    ''' </summary>
    Public Function EnumWindowsProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Integer
        Dim sbuf As String
        Dim ret As Integer

        ' Gives GetWindowText a 255-character buffer and passes its length as the limit on what it
        ' may write.
        sbuf = Space(255)

        ' Returning nonzero keeps EnumWindows going. A zero handle stops the enumeration without
        ' recording anything.
        If hwnd <> 0 Then
            '◎指定されたウィンドウハンドルをタイトルを取得
            ret = GetWindowText(hwnd, sbuf, Len(sbuf))
            If WinTitleCount > UBound(WinTitle) Then
                ReDim Preserve WinTitle(WinTitleCount)
                ReDim Preserve WinHwnd(WinTitleCount)
            End If
            WinTitle(WinTitleCount) = sbuf
            WinHwnd(WinTitleCount) = hwnd
            WinTitleCount = WinTitleCount + 1
            '◎記録

            Return -1 'Trueを返す(列挙継続)
        Else
            Return 0 'Falseやでとタイトル取得せず
        End If
    End Function

    ''' <summary>
    ''' Rewrites the page label that SetStatusbar created as current page over total. The total
    ''' comes from RealTotalPage when print mode 2 uses real pages, and from pobjHM.TotalPageCount
    ''' otherwise. A page box showing 3 with 12 pages gives " ページ ： 3/12".
    ''' </summary>
    Public Sub ChangeStatusPagePanel()

        If HPTForm.DeviceSection.PrintPage = 2 And HPTForm.DeviceSection.RealPageFlg Then
            pfrmPrevWin.StatusBar.Items(STPKEY_ORIENTTYPE).Text = " ページ ： " & pfrmPrevWin.ToolBar.Items(TB_PAGENO_TEXTBOX).Text & "/" & HPTForm.DeviceSection.RealTotalPage & " "
        Else
            pfrmPrevWin.StatusBar.Items(STPKEY_ORIENTTYPE).Text = " ページ ： " & pfrmPrevWin.ToolBar.Items(TB_PAGENO_TEXTBOX).Text & "/" & pobjHM.TotalPageCount
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Only ReleaseMode 0 has an effect, which is to drop the reference held in pobjHMAPI; any
    ''' other mode is only logged.
    ''' </summary>
    Public Sub ReleaseObject(Optional ByVal ReleaseMode As Integer = 0)
        pobjMF.InfoErrorLog("Call MainCode:ReleaseObject(" & ReleaseMode & ")")
        Select Case ReleaseMode
            Case 0
                pobjHMAPI = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' Deletes top-level files matching HMPVTEMP*.emf, the prefix Main uses when it names
    ''' pobjPRINTER's temp file. Each error is cleared and execution resumes at the next statement,
    ''' so one undeletable file does not stop the rest from being deleted.
    ''' </summary>
    Public Sub DeleteTempFileAll()
        '全テンポラリファイルを削除する
        On Error GoTo L0
        Dim strTarget As String
        For Each strTarget In My.Computer.FileSystem.GetFiles(pstrHMP_TempDir, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "HMPVTEMP*.emf")
            Call pobjMF.FileDelete(strTarget, MyFunction.FILEDELETEMODE.NoMessage)
        Next strTarget
        Exit Sub
L0:
        Call Err.Clear()
        Resume Next

    End Sub


    Public Sub ReSizeWindow(ByVal AForm As Form)

        '---------------------------------------------------------
        'ウィンドウサイズ(デフォルト)調整

        On Error Resume Next

        'Select Caseで有効な値は まずどのフォームからかを指定する必要あり
        ' Only "PrevWin" is handled, and it sizes the global pfrmPrevWin.
        Select Case AForm.Name

            Case "PrevWin"      'プレビュー

                With pfrmPrevWin
                    ' A minimized form has an empty client area, which would give the panel zero
                    ' or negative height. Otherwise the panel fills the gap between toolbar and
                    ' status bar: a 500-pixel client area with a 25-pixel toolbar and a 22-pixel
                    ' status bar gives a 453-pixel panel at top 25.
                    If .WindowState <> FormWindowState.Minimized Then
                        .MainPanel.Top = .ToolBar.Height
                        .MainPanel.Left = 0
                        .MainPanel.Width = .ClientRectangle.Width
                        .MainPanel.Height = .ClientRectangle.Height - (.ToolBar.Height + .StatusBar.Height)
                    End If
                End With

        End Select

    End Sub

    ''' <summary>
    ''' Removes every double quote, then every single quote, from anywhere in the string. Each pass
    ''' removes one quote and scans again from the start, so "a'b" (double quotes included) becomes
    ''' a'b after the first loop and ab after the second. Input that is empty, or becomes empty once
    ''' the double quotes are gone, returns an empty string.
    ''' </summary>
    Public Function CutQuote(ByVal BaseString As String) As String

        Dim BaseStr As String, PS As Short
        Dim ResStr As String
        ResStr = ""
        BaseStr = BaseString
        Select Case BaseStr
            Case ""
                GoTo L0
        End Select

        ' Each case removes the quote it found: position 1 drops the first character, the last
        ' position drops the final one, and any other position splices around it. A string that is
        ' a single quote matches position 1 first.
        Do
            PS = InStr(1, BaseStr, """", CompareMethod.Text)    'ダブル
            Select Case PS
                Case 0                      '引用符を発見せず
                    Exit Do                 'ループ抜け

                Case 1                      '先頭に引用あり
                    BaseStr = Mid(BaseStr, 2)

                Case Len(BaseStr)           '末尾に引用あり
                    BaseStr = Left(BaseStr, Len(BaseStr) - 1)

                Case Else   '中間に引用あり
                    BaseStr = Left(BaseStr, PS - 1) & Mid(BaseStr, PS + 1)

            End Select

        Loop

        ResStr = BaseStr

        Select Case BaseStr
            Case ""
                GoTo L0
        End Select

        Do
            PS = InStr(1, BaseStr, "'", CompareMethod.Text)  'シングル
            Select Case PS
                Case 0                      '引用符を発見せず
                    Exit Do                 'ループ抜け
                Case 1                      '先頭に引用あり
                    BaseStr = Mid(BaseStr, 2)
                Case Len(BaseStr)           '末尾に引用あり
                    BaseStr = Left(BaseStr, Len(BaseStr) - 1)
                Case Else   '中間に引用あり
                    BaseStr = Left(BaseStr, PS - 1) & Mid(BaseStr, PS + 1)
            End Select

        Loop

        ResStr = BaseStr

L0:
        Return ResStr

    End Function

    ''' <summary>
    ''' Lays out the paper inside MainPanel one axis at a time. When the paper does not fit, it is
    ''' pinned 20 pixels from the edge and its scroll bar is shown; when it fits comfortably, it is
    ''' centred and the bar hidden. The vertical axis is settled first, so horizontal centring sees
    ''' the new NSScroll visibility, while vertical centring reads the WEScroll visibility left by
    ''' the previous layout.
    ''' </summary>
    Public Sub ResetPaperPos()
        'ページのCENTERポジション設定
        Dim i As Integer = 0
        Dim sMax As Integer

        '縦のスクロール
        With pfrmPrevWin.NSScroll
            ' The fit threshold leaves room for three scroll-bar thicknesses. With a client height
            ' of 600 and a bar height of 17 the threshold is 549, so an 800-pixel paper overflows
            ' by an sMax of 251, giving LargeChange 251, SmallChange 50 and Maximum 502.
            If pfrmPrevWin.Paper.Height >= pfrmPrevWin.MainPanel.ClientRectangle.Height - (pfrmPrevWin.WEScroll.Height * 3) Then
                pfrmPrevWin.Paper.Top = 20
                .Visible = True

                '▲移動量の最大を定数に格納
                sMax = pfrmPrevWin.Paper.Height - (pfrmPrevWin.MainPanel.ClientRectangle.Height - (pfrmPrevWin.WEScroll.Height * 3))
                ' sMax is below the paper height whenever the threshold is positive, so the
                ' half-height branch is reached only when the panel is smaller than three bar
                ' thicknesses.
                If sMax < pfrmPrevWin.Paper.Height Then
                    .LargeChange = sMax
                Else
                    .LargeChange = pfrmPrevWin.Paper.Height / 2
                End If
                '▲小さい移動量は大きい移動量の1/5に設定
                .SmallChange = .LargeChange / 5
                '▲移動量は0から移動量の最大に設定。
                .Minimum = 0
                ' A scroll bar's value can reach only Maximum minus LargeChange plus 1. Adding
                ' LargeChange therefore lets the value run up to sMax plus 1 (502 - 251 + 1 = 252
                ' in the example above), which covers the whole overflow.
                .Maximum = sMax + .LargeChange  '←微調整

                ' ▲初期値を設定
                .Value = 0

            Else
                ' When the paper neither overflows nor passes this smaller test, the bar and the
                ' position are left as they were. Otherwise the bar is hidden and the paper
                ' centred by integer division: a panel of 600 and a paper of 400 with no
                ' horizontal bar give top 100.
                If pfrmPrevWin.Paper.Height < pfrmPrevWin.MainPanel.Height + pfrmPrevWin.WEScroll.Height - 36 Then
                    .Visible = False
                    .Minimum = 0
                    .Maximum = 0 + .LargeChange - 1
                    If pfrmPrevWin.WEScroll.Visible = True Then
                        '横スクロールあるか？
                        pfrmPrevWin.Paper.Top = (pfrmPrevWin.MainPanel.Height - (pfrmPrevWin.Paper.Height + pfrmPrevWin.WEScroll.Height)) \ 2
                    Else
                        '横スクロールないによって高さへらす
                        pfrmPrevWin.Paper.Top = (pfrmPrevWin.MainPanel.Height - pfrmPrevWin.Paper.Height) \ 2

                    End If
                End If

            End If
        End With
        '横のスクロール
        With pfrmPrevWin.WEScroll
            ' Follows the same rule as the vertical axis, but this fit test is strictly greater
            ' than. A paper exactly at the threshold therefore counts as fitting horizontally,
            ' while at the same size it would overflow vertically.
            If pfrmPrevWin.Paper.Width > (pfrmPrevWin.MainPanel.ClientRectangle.Width - (pfrmPrevWin.NSScroll.Width * 3)) Then
                pfrmPrevWin.Paper.Left = 20
                .Visible = True
                '▲移動量の最大を定数に格納
                sMax = pfrmPrevWin.Paper.Width - (pfrmPrevWin.MainPanel.ClientRectangle.Width - (pfrmPrevWin.NSScroll.Width * 3))
                If sMax < pfrmPrevWin.Paper.Width Then
                    .LargeChange = sMax
                Else
                    .LargeChange = pfrmPrevWin.Paper.Width / 2
                End If
                '▲小さい移動量は大きい移動量の1/5に設定
                .SmallChange = .LargeChange / 5
                '▲移動量は0から移動量の最大に設定。
                .Minimum = 0
                .Maximum = sMax + .LargeChange  '←微調整
                ' ▲初期値を設定
                .Value = 0
            Else
                If pfrmPrevWin.Paper.Width < pfrmPrevWin.MainPanel.Width + pfrmPrevWin.NSScroll.Width - 36 Then
                    .Visible = False
                    .Minimum = 0
                    .Maximum = 0
                    If pfrmPrevWin.NSScroll.Visible = True Then
                        '縦スクロールあるか？
                        pfrmPrevWin.Paper.Left = (pfrmPrevWin.MainPanel.Width - (pfrmPrevWin.Paper.Width + pfrmPrevWin.NSScroll.Width)) \ 2
                    Else
                        '縦スクロールないによって幅へらす
                        pfrmPrevWin.Paper.Left = (pfrmPrevWin.MainPanel.Width - pfrmPrevWin.Paper.Width) \ 2

                    End If
                End If

            End If
        End With
        'スクロールの有無によるCorrectBarの表示非表示
        If pfrmPrevWin.NSScroll.Visible = False And pfrmPrevWin.WEScroll.Visible = False Then
            ' MaskPic is shown whenever at least one scroll bar is visible, and hidden only when
            ' both are hidden.
            pfrmPrevWin.MaskPic.Visible = False
        Else
            pfrmPrevWin.MaskPic.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Places eight one-pixel labels, two at each paper corner, each reaching from the paper edge
    ''' to the scaled minimum margin: one vertical at the margin's column and one horizontal at its
    ''' row. With a left margin of 10 and a zoom of 1.5, the top-left vertical mark sits at x 15 and
    ''' the horizontal one is 15 pixels wide. Sizes come from pdblViewRatio, so ResizePaperSize must
    ''' set it first.
    ''' </summary>
    Public Sub RemoveMarginLine()
        Dim dblRatio As Double
        Dim aPos As System.Drawing.Point
        Dim aSize As System.Drawing.Size
        Dim PColor As Drawing.Color
        Dim aLabel As Label

        'マージンラインを削除する
        dblRatio = pdblViewRatio   '倍率
        With pfrmPrevWin
            aPos.X = 0
            aPos.Y = 0
            aSize.Width = .Paper.Width
            aSize.Height = .Paper.Height
            ' All eight marks are coloured with MainPanel's back colour, so they match the
            ' surrounding background rather than standing out as lines.
            PColor = .MainPanel.BackColor
            '左上
            aLabel = .MarginLine0
            With aLabel
                .AutoSize = False
                .Text = ""
                .BackColor = PColor
                .Left = CInt(aPos.X + HPTForm.DeviceSection.MinMarginLeftT * dblRatio)
                .Top = aPos.Y
                .Height = CInt(HPTForm.DeviceSection.MinMarginTopT * dblRatio)
                .Width = 1
            End With
            aLabel = .MarginLine1
            With aLabel
                .AutoSize = False
                .Text = ""
                .BackColor = PColor
                .Left = aPos.X
                .Top = CInt(aPos.Y + HPTForm.DeviceSection.MinMarginTopT * dblRatio)
                .Height = 1
                .Width = CInt(HPTForm.DeviceSection.MinMarginLeftT * dblRatio)
            End With
            '右上
            aLabel = .MarginLine2
            With aLabel
                .AutoSize = False
                .Text = ""
                .BackColor = PColor
                ' Right-hand marks are measured back from the paper width: a paper 315 wide with a
                ' right margin of 10 at zoom 1.5 puts them at x 300.
                .Left = CInt(aPos.X + aSize.Width - HPTForm.DeviceSection.MinMarginRightT * dblRatio)
                .Top = aPos.Y
                .Height = CInt(HPTForm.DeviceSection.MinMarginTopT * dblRatio)
                .Width = 1
            End With
            aLabel = .MarginLine3
            With aLabel
                .AutoSize = False
                .Text = ""
                .BackColor = PColor
                .Left = CInt(aPos.X + aSize.Width - HPTForm.DeviceSection.MinMarginRightT * dblRatio)
                .Top = CInt(aPos.Y + HPTForm.DeviceSection.MinMarginTopT * dblRatio)
                .Height = 1
                .Width = CInt(HPTForm.DeviceSection.MinMarginRightT * dblRatio)
            End With
            '左下
            aLabel = .MarginLine4
            With aLabel
                .AutoSize = False
                .Text = ""
                .BackColor = PColor
                .Left = CInt(aPos.X + HPTForm.DeviceSection.MinMarginLeftT * dblRatio)
                ' Bottom marks are measured up from the paper height in the same way.
                .Top = CInt(aPos.Y + aSize.Height - HPTForm.DeviceSection.MinMarginBottomT * dblRatio)
                .Height = CInt(HPTForm.DeviceSection.MinMarginBottomT * dblRatio)
                .Width = 1
            End With
            aLabel = .MarginLine5
            With aLabel
                .AutoSize = False
                .Text = ""
                .BackColor = PColor
                .Left = aPos.X
                .Top = CInt(aPos.Y + aSize.Height - HPTForm.DeviceSection.MinMarginBottomT * dblRatio)
                .Height = 1
                .Width = CInt(HPTForm.DeviceSection.MinMarginLeftT * dblRatio)
            End With
            '右下
            aLabel = .MarginLine6
            With aLabel
                .AutoSize = False
                .Text = ""
                .BackColor = PColor
                .Left = CInt(aPos.X + aSize.Width - HPTForm.DeviceSection.MinMarginRightT * dblRatio)
                .Top = CInt(aPos.Y + aSize.Height - HPTForm.DeviceSection.MinMarginBottomT * dblRatio)
                .Height = CInt(HPTForm.DeviceSection.MinMarginBottomT * dblRatio)
                .Width = 1
            End With
            aLabel = .MarginLine7
            With aLabel
                .AutoSize = False
                .Text = ""
                .BackColor = PColor
                .Left = CInt(aPos.X + aSize.Width - HPTForm.DeviceSection.MinMarginRightT * dblRatio)
                .Top = CInt(aPos.Y + aSize.Height - HPTForm.DeviceSection.MinMarginBottomT * dblRatio)
                .Height = 1
                .Width = CInt(HPTForm.DeviceSection.MinMarginRightT * dblRatio)
            End With
        End With
    End Sub

    ''' <summary>
    ''' Applies the zoom chosen in the toolbar combo. It sizes the paper, places the four MBar
    ''' strips around the printable area, then calls ResetPaperPos, RemoveMarginLine and ShowBoxLine
    ''' in that order. ResetPaperPos needs the new paper size and RemoveMarginLine the new
    ''' pdblViewRatio, both set here beforehand.
    ''' </summary>
    Public Sub ResizePaperSize()
        Dim strRatio As String
        Dim strAfterRatio As String
        Dim dblRatio As Double
        Dim interLeft, interTop, interWidth, interHeight As Integer

        'ペーパー再設定
        strRatio = pfrmPrevWin.ToolBar.Items(TB_PARLIST_COMBOBOX).Text
        ' An empty combo is reset to 100%, both here and on screen, so the slicing below always
        ' has a trailing percent sign to drop.
        If strRatio = "" Then
            strRatio = "100%"
            pfrmPrevWin.ToolBar.Items(TB_PARLIST_COMBOBOX).Text = strRatio
        End If
        ' Drops the final character, the percent sign. The remaining text is converted to a number
        ' implicitly when it is divided, so typed text that is not a number raises an error at
        ' that point.
        strAfterRatio = Left(strRatio, Len(strRatio) - 1)
        ' The factor is the percentage over 100, so "150%" gives 1.5. It is kept in pdblViewRatio
        ' for RemoveMarginLine and other readers.
        dblRatio = strAfterRatio / 100     '約定
        pdblViewRatio = dblRatio
        '連動
        pfrmPrevWin.Paper.SetBounds(pfrmPrevWin.Paper.Left, pfrmPrevWin.Paper.Top, HPTForm.DeviceSection.PaperWidthT * dblRatio, HPTForm.DeviceSection.PaperHeightT * dblRatio)
        '
        interLeft = HPTForm.DeviceSection.MinMarginLeftT * dblRatio
        ' The printable rectangle, scaled. A paper of 210 by 297 with 10 on every side at zoom 1
        ' gives left 10, top 10, width 190 and height 277; each value is stored as an Integer.
        interTop = HPTForm.DeviceSection.MinMarginTopT * dblRatio
        interWidth = (HPTForm.DeviceSection.PaperWidthT - (HPTForm.DeviceSection.MinMarginLeftT + HPTForm.DeviceSection.MinMarginRightT)) * dblRatio
        interHeight = (HPTForm.DeviceSection.PaperHeightT - (HPTForm.DeviceSection.MinMarginTopT + HPTForm.DeviceSection.MinMarginBottomT)) * dblRatio

        With pfrmPrevWin

            ' Each MBar is a 6-pixel strip just outside the printable rectangle. With the numbers
            ' above, the top strip spans x 10 to 200 at y 4 to 10, and the right strip starts at x
            ' 200.
            .MBar0.SetBounds(interLeft, interTop - 6, interWidth, 6)        '上
            .MBar1.SetBounds(interLeft - 6, interTop, 6, interHeight)       '左
            .MBar2.SetBounds(interLeft + interWidth, interTop, 6, interHeight)        '右
            .MBar3.SetBounds(interLeft, interTop + interHeight, interWidth, 6)        '下
        End With

        ResetPaperPos()          'プレビューの移動
        '基点設定
        RemoveMarginLine()
        ' The active body takes precedence, then the active box. When the frame is hidden, the
        ' bars and texts are cleared.
        If pfrmPrevWin.VBarTop.Visible = True Then
            If pobjHPT.ActiveBodyIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBodyIndex, SBLSM.Show, True)
            ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
                ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Show, False)
            End If
        Else
            ' Hiding with an ActiveBoxIndex of -1 takes ShowBoxLine's early path, which hides the
            ' bars and clears the status texts without calling MakeVBox.
            ShowBoxLine(pobjHPT.ActiveBoxIndex, SBLSM.Hide, False)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the toolbar from scratch for the current mode, then seeds the page box and
    ''' pintMinPage, pintMaxPage and pintAPage. Items are found later by Name, so the names given
    ''' here are the keys that ChangeStatusPagePanel, SetStatusbar and ResizePaperSize look up.
    ''' </summary>
    Public Sub SetToolbar()

        Dim i As Integer
        '通常用ボタン
        Dim TBut As ToolStripButton = New ToolStripButton
        Dim TBCb As ToolStripComboBox = New ToolStripComboBox
        Dim TBtxt As ToolStripTextBox = New ToolStripTextBox
        Dim TBSep As ToolStripSeparator = New ToolStripSeparator
        Dim SizeInit As Size

        With pfrmPrevWin
            '基礎設定（クリア）
            If .ToolBar.Items.Count <> 0 Then
                ' Removing from the last index down keeps the remaining indices valid while the
                ' collection shrinks.
                For i = .ToolBar.Items.Count - 1 To 0 Step -1
                    .ToolBar.Items.RemoveAt(i)
                Next i
            End If
            '基礎設定（設定）
            .ToolBar.ImageList = .TBImage
            ' Buttons get their pictures through ImageKey, which resolves against the ImageList
            ' attached just above.
            .ToolBar.ShowItemToolTips = True

            '共適閉じるボタン
            TBut = New ToolStripButton
            With TBut
                .Name = TB_CLOSE_BUTTON
                .ImageKey = TB_CLOSE_BUTTON
                .ToolTipText = "閉じる"
            End With
            .ToolBar.Items.Add(TBut)

            '各モード専用ボタン
            Select Case pintPrevShowMode
                ' Edit mode adds box editing, undo and redo, and a switch to preview; delete,
                ' properties, undo and redo start disabled. Preview mode adds print, print preview
                ' and a switch to edit. Any other mode value adds neither group.
                Case PSM.SHOWMODE_EDIT
                    '区切り
                    TBSep = New ToolStripSeparator
                    With TBSep
                        .Name = "Spa1"
                    End With
                    '追加
                    .ToolBar.Items.Add(TBSep)
                    'Add box ボタン
                    TBut = New ToolStripButton
                    With TBut
                        .Name = TB_ADDBOX_BUTTON
                        .ImageKey = TB_ADDBOX_BUTTON
                        .ToolTipText = "BOXの新規追加"
                    End With
                    .ToolBar.Items.Add(TBut)
                    'delete box ボタン
                    TBut = New ToolStripButton
                    With TBut
                        .Name = TB_DELETE_BUTTON
                        .ImageKey = TB_DELETE_BUTTON
                        .ToolTipText = "削除"
                        .Enabled = False
                    End With
                    .ToolBar.Items.Add(TBut)
                    'Box Prop ボタン
                    TBut = New ToolStripButton
                    With TBut
                        .Name = TB_PROP_BUTTON
                        .ImageKey = TB_PROP_BUTTON
                        .ToolTipText = "プロパティ"
                        .Enabled = False
                    End With
                    .ToolBar.Items.Add(TBut)
                    'Undo ボタン
                    TBut = New ToolStripButton
                    With TBut
                        .Name = TB_UNDO_BUTTON
                        .ImageKey = TB_UNDO_BUTTON
                        .ToolTipText = "元に戻す"
                        .Enabled = False
                    End With
                    .ToolBar.Items.Add(TBut)
                    'Redo ボタン
                    TBut = New ToolStripButton
                    With TBut
                        .Name = TB_REDO_BUTTON
                        .ImageKey = TB_REDO_BUTTON
                        ' MakeKeyChr indexes follow the CONFIG fields: 0 print, 1 print preview, 2
                        ' undo, 3 redo, 4 mode change. With default settings this tooltip reads
                        ' やり直し (Ctrl+Y).
                        .ToolTipText = "やり直し (" & MakeKeyChr(3) & ")"
                        .Enabled = False
                    End With
                    .ToolBar.Items.Add(TBut)

                    '区切り
                    TBSep = New ToolStripSeparator
                    With TBSep
                        .Name = "Spa2"
                    End With
                    .ToolBar.Items.Add(TBSep)
                    'prev mode ボタン
                    TBut = New ToolStripButton
                    With TBut
                        .Name = TB_PREVMODE_BUTTON
                        .ImageKey = TB_PREVMODE_BUTTON
                        .ToolTipText = "プレビューモードにする (" & MakeKeyChr(4) & ")"
                    End With
                    .ToolBar.Items.Add(TBut)
                Case PSM.SHOWMODE_PREV
                    'print ボタン
                    TBut = New ToolStripButton
                    With TBut
                        .Name = TB_PRINT_BUTTON
                        .ImageKey = TB_PRINT_BUTTON
                        .ToolTipText = "印刷実行 (" & MakeKeyChr(0) & ")"
                    End With
                    .ToolBar.Items.Add(TBut)
                    'preprint ボタン
                    TBut = New ToolStripButton
                    With TBut
                        .Name = TB_PREPRINT_BUTTON
                        .ImageKey = TB_PREPRINT_BUTTON
                        .ToolTipText = "プレビュー印刷 (" & MakeKeyChr(1) & ")"
                    End With
                    .ToolBar.Items.Add(TBut)
                    'edit mode ボタン
                    TBut = New ToolStripButton
                    With TBut
                        .Name = TB_EDITMODE_BUTTON
                        .ImageKey = TB_EDITMODE_BUTTON
                        .ToolTipText = "レイアウト編集モードにする (" & MakeKeyChr(4) & ")"
                    End With
                    .ToolBar.Items.Add(TBut)

            End Select


            '各モード共通ボタン
            'Setup ボタン
            TBut = New ToolStripButton
            With TBut
                .Name = TB_SETUP_BUTTON
                .ImageKey = TB_SETUP_BUTTON
                .ToolTipText = "設定 (CTRL+S)"
            End With
            .ToolBar.Items.Add(TBut)

            'Help ボタン
            TBut = New ToolStripButton
            With TBut
                .Name = TB_HELP_BUTTON
                .ImageKey = TB_HELP_BUTTON
                .ToolTipText = "ヘルプ"
            End With
            .ToolBar.Items.Add(TBut)

            '区切り
            TBSep = New ToolStripSeparator
            With TBSep
                .Name = "Spa3"
            End With
            .ToolBar.Items.Add(TBSep)

            'ComboBox
            TBCb = New ToolStripComboBox
            ' The zoom choices run from 400%, which matches MAX_PAR, down to 50%. Index 5 is 100%,
            ' and it stays selected unless a stored value matches another item.
            Dim strCbv As String
            Dim i2 As Integer
            With TBCb
                .Name = TB_PARLIST_COMBOBOX
                .ToolTipText = "表示倍率"
                .Items.Add("400%")
                .Items.Add("300%")
                .Items.Add("200%")
                .Items.Add("150%")
                .Items.Add("125%")
                .Items.Add("100%")
                .Items.Add("75%")
                .Items.Add("50%")
                .SelectedIndex = 5      '←100%

                '最後の倍率設定
                pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
                pobjMF.RegSection = REG_CONF
                strCbv = pobjMF.RegistoryGet("ParList", "")
                ' Val reads the leading number, so a stored 150% gives 150 and is kept. A missing
                ' or unparsable value gives 0 and falls back to 100%.
                If CInt(Val(strCbv)) <= 0 Then
                    '初期化
                    strCbv = "100%"
                End If
                ' ResizePaperSize later reads this text as the zoom, so the stored value becomes
                ' the starting zoom.
                .Text = strCbv
                '該当
                If Len(strCbv) = 0 Then
                Else
                    For i2 = 0 To .Items.Count - 1
                        If strCbv = .Items(i2) Then
                            .SelectedIndex = i2
                            Exit For
                        End If
                    Next
                End If
                .AutoSize = False
                ' AutoSize is turned off first so that the fixed 80-pixel width is kept.
                SizeInit = New Size(80, .Height)
                .Size = SizeInit
            End With
            .ToolBar.Items.Add(TBCb)
            'ページ編集
            TBtxt = New ToolStripTextBox
            With TBtxt
                .Name = TB_PAGENO_TEXTBOX
                .ToolTipText = "ページ番号"
                .TextBoxTextAlign = HorizontalAlignment.Right
                .AutoSize = False
                SizeInit = New Size(30, .Height)
                .Size = SizeInit
            End With
            .ToolBar.Items.Add(TBtxt)
            'Prev page ボタン
            TBut = New ToolStripButton
            With TBut
                .Name = TB_PAGEDOWN_BUTTON
                .ImageKey = TBIMG_PREVPAGE
                .ToolTipText = "前ページ"
            End With
            .ToolBar.Items.Add(TBut)
            'next page ボタン
            TBut = New ToolStripButton
            With TBut
                .Name = TB_PAGEUP_BUTTON
                .ImageKey = TBIMG_NEXTPAGE
                .ToolTipText = "次ページ"
            End With
            .ToolBar.Items.Add(TBut)

            'gototop ボタン
            TBut = New ToolStripButton
            With TBut
                .Name = TB_PAGETOP_BUTTON
                .ImageKey = TBIMG_GOTOPPAGE
                .ToolTipText = "先頭ページ"
            End With
            .ToolBar.Items.Add(TBut)

            'end page ボタン
            TBut = New ToolStripButton
            With TBut
                .Name = TB_PAGEEND_BUTTON
                .ImageKey = TBIMG_GOENDPAGE
                .ToolTipText = "最終ページ"
            End With
            .ToolBar.Items.Add(TBut)
            ' With overflow turned off, items that do not fit are not moved into an overflow menu.
            .ToolBar.CanOverflow = False

            'page値の連動(Hidemaru)
            Select Case HPTForm.DeviceSection.PrintPage
                ' Print modes 0 and 1 page through pobjHM.TotalPageCount, mode 2 with real pages
                ' through RealTotalPage, and mode 2 otherwise from StartPage to EndPage; any other
                ' value leaves the page box and counters untouched. Each case starts on its first
                ' page, so previous and first are disabled. When the first page is also the last,
                ' next, last and the page box are disabled too, so StartPage 3 with EndPage 3
                ' disables all five.
                Case 0, 1
                    .ToolBar.Items(TB_PAGENO_TEXTBOX).Text = "1"
                    .ToolBar.Items(TB_PAGEDOWN_BUTTON).Enabled = False
                    .ToolBar.Items(TB_PAGETOP_BUTTON).Enabled = False
                    pintMinPage = 1
                    pintMaxPage = pobjHM.TotalPageCount
                    pintAPage = CInt(.ToolBar.Items(TB_PAGENO_TEXTBOX).Text)
                    If pintAPage >= pintMaxPage Then
                        '最終ページ
                        .ToolBar.Items(TB_PAGEUP_BUTTON).Enabled = False
                        .ToolBar.Items(TB_PAGEEND_BUTTON).Enabled = False
                        .ToolBar.Items(TB_PAGENO_TEXTBOX).Enabled = False
                    End If
                Case 2
                    If HPTForm.DeviceSection.RealPageFlg Then
                        .ToolBar.Items(TB_PAGENO_TEXTBOX).Text = "1"
                        .ToolBar.Items(TB_PAGEDOWN_BUTTON).Enabled = False
                        .ToolBar.Items(TB_PAGETOP_BUTTON).Enabled = False
                        pintMinPage = 1
                        pintMaxPage = HPTForm.DeviceSection.RealTotalPage
                        pintAPage = CInt(.ToolBar.Items(TB_PAGENO_TEXTBOX).Text)
                        If pintAPage >= pintMaxPage Then
                            '最終ページ
                            .ToolBar.Items(TB_PAGEUP_BUTTON).Enabled = False
                            .ToolBar.Items(TB_PAGEEND_BUTTON).Enabled = False
                            .ToolBar.Items(TB_PAGENO_TEXTBOX).Enabled = False
                        End If
                    Else
                        ' CInt on the page box text then reads StartPage back as the current page.
                        .ToolBar.Items(TB_PAGENO_TEXTBOX).Text = HPTForm.DeviceSection.StartPage
                        .ToolBar.Items(TB_PAGEDOWN_BUTTON).Enabled = False
                        .ToolBar.Items(TB_PAGETOP_BUTTON).Enabled = False
                        pintMinPage = HPTForm.DeviceSection.StartPage
                        pintMaxPage = HPTForm.DeviceSection.EndPage
                        pintAPage = CInt(.ToolBar.Items(TB_PAGENO_TEXTBOX).Text)
                        If pintAPage >= pintMaxPage Then
                            '最終ページ
                            .ToolBar.Items(TB_PAGEUP_BUTTON).Enabled = False
                            .ToolBar.Items(TB_PAGEEND_BUTTON).Enabled = False
                            .ToolBar.Items(TB_PAGENO_TEXTBOX).Enabled = False
                        End If

                    End If

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Builds the tooltip text for one configured shortcut: the modifier mask picks a prefix and
    ''' the key code picks a name. A mask of 3 with key code 80 gives Ctrl+Shift+P.
    ''' </summary>
    Public Function MakeKeyChr(ByVal TypeIndex As Short) As String
        Dim CodeNum As String
        Dim CodeStr As String
        Dim CodeMask As String
        Dim CodeMaskStr As String
        CodeNum = ""
        CodeStr = ""
        CodeMask = ""
        CodeMaskStr = ""
        Dim RetStr As String
        RetStr = ""

        'キーコード取得
        Select Case TypeIndex
            Case 0
                CodeNum = pconfKey.Print
                CodeMask = pconfKey.PrintMask
            Case 1
                CodeNum = pconfKey.PrePrint
                CodeMask = pconfKey.PrePrintMask
            Case 2
                CodeNum = pconfKey.Undo
                CodeMask = pconfKey.UndoMask
            Case 3
                CodeNum = pconfKey.Redo
                CodeMask = pconfKey.RedoMask
            Case 4
                CodeNum = pconfKey.ChangeMode
                CodeMask = pconfKey.ChangeModeMask
        End Select

        ' The mask is the sum of Shift 1, Ctrl 2 and Alt 4, matching MakeMaskKeyCode; 0, or any
        ' value above 7, gives no prefix.
        Select Case CodeMask
            Case 1
                CodeMaskStr = "Shift+"
            Case 2
                CodeMaskStr = "Ctrl+"
            Case 3
                CodeMaskStr = "Ctrl+Shift+"
            Case 4
                CodeMaskStr = "Alt+"
            Case 5
                CodeMaskStr = "Ctrl+Alt+"
            Case 6
                CodeMaskStr = "Alt+Shift+"
            Case 7
                CodeMaskStr = "Ctrl+Alt+Shift+"
            Case Else
                CodeMaskStr = ""
        End Select

        'キーコード変換
        Select Case CodeNum
            ' Keypad and function keys get fixed names because Chr of their codes would give
            ' unrelated characters; F1's code, for example, would come out as P.
            Case System.Windows.Forms.Keys.NumPad0
                CodeStr = "num0"
            Case System.Windows.Forms.Keys.NumPad1
                CodeStr = "num1"
            Case System.Windows.Forms.Keys.NumPad2
                CodeStr = "num2"
            Case System.Windows.Forms.Keys.NumPad3
                CodeStr = "num3"
            Case System.Windows.Forms.Keys.NumPad4
                CodeStr = "num4"
            Case System.Windows.Forms.Keys.NumPad5
                CodeStr = "num5"
            Case System.Windows.Forms.Keys.NumPad6
                CodeStr = "num6"
            Case System.Windows.Forms.Keys.NumPad7
                CodeStr = "num7"
            Case System.Windows.Forms.Keys.NumPad8
                CodeStr = "num8"
            Case System.Windows.Forms.Keys.NumPad9
                CodeStr = "num9"
            Case System.Windows.Forms.Keys.Multiply
                CodeStr = "num*"
            Case System.Windows.Forms.Keys.Add
                CodeStr = "num+"
            Case System.Windows.Forms.Keys.Subtract
                CodeStr = "num-"
            Case System.Windows.Forms.Keys.Decimal
                CodeStr = "num."
            Case System.Windows.Forms.Keys.Divide
                CodeStr = "num/"
            Case System.Windows.Forms.Keys.F1
                CodeStr = "F1"
            Case System.Windows.Forms.Keys.F2
                CodeStr = "F2"
            Case System.Windows.Forms.Keys.F3
                CodeStr = "F3"
            Case System.Windows.Forms.Keys.F4
                CodeStr = "F4"
            Case System.Windows.Forms.Keys.F5
                CodeStr = "F5"
            Case System.Windows.Forms.Keys.F6
                CodeStr = "F6"
            Case System.Windows.Forms.Keys.F7
                CodeStr = "F7"
            Case System.Windows.Forms.Keys.F8
                CodeStr = "F8"
            Case System.Windows.Forms.Keys.F9
                CodeStr = "F9"
            Case System.Windows.Forms.Keys.F10
                CodeStr = "F10"
            Case System.Windows.Forms.Keys.F11
                CodeStr = "F11"
            Case System.Windows.Forms.Keys.F12
                CodeStr = "F12"
            ' Codes 186 to 222 map to the punctuation characters listed here rather than to what
            ' Chr of the code would produce.
            Case 186
                CodeStr = ":"
            Case 187
                CodeStr = ";"
            Case 188
                CodeStr = ","
            Case 189
                CodeStr = "-"
            Case 190
                CodeStr = "."
            Case 191
                CodeStr = "/"
            Case 192
                CodeStr = "@"
            Case 219
                CodeStr = "["
            Case 220
                CodeStr = "\"
            Case 221
                CodeStr = "]"
            Case 222
                CodeStr = "^"
            ' Letters and digits fall through to Chr of the code, upper-cased, so code 90 gives Z.
            Case Else
                CodeStr = UCase(Chr(CodeNum))
        End Select


        If Len(CodeMaskStr) = 0 Then
            RetStr = CodeStr
        Else
            RetStr = CodeMaskStr & CodeStr
        End If
        Return RetStr
    End Function

    ''' <summary>
    ''' Rebuilds the status bar as five labels: printer, paper size in millimetres, page over total,
    ''' selected item and coordinates. The page label copies the toolbar's page box, so SetToolbar
    ''' must run first; the last two labels start empty and ShowBoxLine fills them. Any error is
    ''' logged with its number and description, cleared, and execution continues at the next
    ''' statement.
    ''' </summary>
    Public Sub SetStatusbar()
        Dim TSP As ToolStripStatusLabel = New ToolStripStatusLabel

        On Error GoTo L0

        Dim AStatusbar As StatusStrip = pfrmPrevWin.StatusBar
        With AStatusbar
            '削除
            If .Items.Count <> 0 Then
                ' Items are removed from the end backwards so the indices stay valid.
                For i As Integer = .Items.Count - 1 To 0 Step -1
                    .Items.RemoveAt(i)
                Next
            End If

            'プリンタ名表示
            TSP = New ToolStripStatusLabel
            With TSP
                .Name = STPKEY_PRINTERNAME
                .AutoSize = True
                .AutoToolTip = True
                .ToolTipText = "プリンタ名"
                .DisplayStyle = ToolStripItemDisplayStyle.Text
                .Text = HPTForm.DeviceSection.Printer
            End With
            .Items.Add(TSP)

            '用紙サイズ
            TSP = New ToolStripStatusLabel
            With TSP
                .Name = STPKEY_PAPERNAME
                .AutoSize = True
                .AutoToolTip = True
                .ToolTipText = "用紙名"
                .DisplayStyle = ToolStripItemDisplayStyle.Text
                ' For an A4 sheet of 210 by 297 mm this reads 用紙 ： A4 ( 210 mm * 297 mm ).
                .Text = "用紙 ： " & HPTForm.DeviceSection.PaperSize & " ( " & HPTForm.DeviceSection.PaperWidthMM & " mm * " & HPTForm.DeviceSection.PaperHeightMM & " mm )"
            End With
            .Items.Add(TSP)

            '表示ページ/総ページ
            If HPTForm.DeviceSection.PrintPage = 2 And HPTForm.DeviceSection.RealPageFlg = True Then

                ' Uses the same test as ChangeStatusPagePanel, so the label starts with the same
                ' total that the later updates write.
                TSP = New ToolStripStatusLabel

                With TSP
                    .Name = STPKEY_ORIENTTYPE
                    .AutoSize = True
                    .AutoToolTip = True
                    .ToolTipText = "表示ページ/総ページ"
                    .DisplayStyle = ToolStripItemDisplayStyle.Text
                    .Text = " ページ ： " & pfrmPrevWin.ToolBar.Items(TB_PAGENO_TEXTBOX).Text & "/" & HPTForm.DeviceSection.RealTotalPage
                End With
                .Items.Add(TSP)
            Else
                TSP = New ToolStripStatusLabel
                With TSP
                    .Name = STPKEY_ORIENTTYPE
                    .AutoSize = True
                    .AutoToolTip = True
                    .ToolTipText = "表示ページ/総ページ"
                    .DisplayStyle = ToolStripItemDisplayStyle.Text
                    .Text = " ページ ： " & pfrmPrevWin.ToolBar.Items(TB_PAGENO_TEXTBOX).Text & "/" & pobjHM.TotalPageCount
                End With
                .Items.Add(TSP)
            End If
            '選択インデックス=この選択したオジェクトのインデックスを記す
            TSP = New ToolStripStatusLabel
            With TSP
                .Name = STPKEY_SELINDEX
                .AutoSize = True
                .AutoToolTip = False
                .DisplayStyle = ToolStripItemDisplayStyle.Text
                .Text = ""
            End With
            .Items.Add(TSP)

            '処理中の数値(座標)
            TSP = New ToolStripStatusLabel
            With TSP
                .Name = STPKEY_MOVEPOINT
                .AutoSize = True
                .AutoToolTip = False
                .DisplayStyle = ToolStripItemDisplayStyle.Text
                .Text = ""
            End With
            .Items.Add(TSP)

        End With

        Exit Sub

L0:
        Call pobjMF.InfoErrorLog("MC:SS(" & Err.Number & ":" & Err.Description & ")")
        Err.Clear()
        Resume Next

    End Sub

    ''' <summary>
    ''' Reads the five shortcut pairs from REG_CONF under the current user. Each mask defaults to 2
    ''' (Ctrl) and each key to its letter: print P, print preview R, undo Z, redo Y, mode change C.
    ''' A stored key code of 0 is replaced by the default letter, but a stored mask of 0 is kept,
    ''' and MakeKeyChr shows that as a bare key. CInt raises on a non-numeric stored value.
    ''' </summary>
    Public Sub LoadConfig()
        '起動時の初期設定読み込み

        With pobjMF
            .RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
            .RegSection = REG_CONF

            'キー設定デフォルト用
            'P+CTRL
            pconfKey.PrintMask = CInt(.RegistoryGet("PrintMaskKey", 2))
            pconfKey.Print = CInt(.RegistoryGet("PrintKey", Keys.P))
            If pconfKey.Print = 0 Then
                pconfKey.Print = Keys.P
            End If
            'R+CTRL
            pconfKey.PrePrintMask = CInt(.RegistoryGet("PrePrintMaskKey", 2))
            pconfKey.PrePrint = CInt(.RegistoryGet("PrePrintKey", Keys.R))
            If pconfKey.PrePrint = 0 Then
                pconfKey.PrePrint = Keys.R
            End If
            'Z+CTRL
            pconfKey.UndoMask = CInt(.RegistoryGet("UndoMaskKey", 2))
            pconfKey.Undo = CInt(.RegistoryGet("UndoKey", Keys.Z))
            If pconfKey.Undo = 0 Then
                pconfKey.Undo = Keys.Z
            End If
            'Y+CTRL
            pconfKey.RedoMask = CInt(.RegistoryGet("RedoMaskKey", 2))
            pconfKey.Redo = CInt(.RegistoryGet("RedoKey", Keys.Y))
            If pconfKey.Redo = 0 Then
                pconfKey.Redo = Keys.Y
            End If
            'C+CTRL
            pconfKey.ChangeModeMask = CInt(.RegistoryGet("ChangeModeMaskKey", 2))
            pconfKey.ChangeMode = CInt(.RegistoryGet("ChangeModeKey", Keys.C))
            If pconfKey.ChangeMode = 0 Then
                pconfKey.ChangeMode = Keys.C
            End If
        End With

    End Sub

    ''' <summary>
    ''' Shows or hides the four VBar strips that frame the selected item and writes its index and
    ''' geometry to the status bar. AFlg chooses between body sections and box sections.
    ''' pobjHPT.MakeVBox is called with the same index and flag before any bar is shown or hidden.
    ''' </summary>
    Public Sub ShowBoxLine(ByVal BoxIndex As Integer, ByVal ShowMode As SBLSM, ByVal AFlg As Boolean)
        '選択時枠太く
        Dim ComPos As Point
        Dim CurSize As Size

        Dim StrIt As String

        ' -1 means nothing is selected: the bars are hidden, both status labels cleared, and
        ' MakeVBox is not called.
        If BoxIndex = -1 Then
            With pfrmPrevWin
                .VBarTop.Visible = False
                .VBarLeft.Visible = False
                .VBarRight.Visible = False
                .VBarBottom.Visible = False

                .StatusBar.Items(STPKEY_SELINDEX).Text = ""
                .StatusBar.Items(STPKEY_MOVEPOINT).Text = ""
            End With
            Exit Sub
        Else
            pobjHPT.MakeVBox(BoxIndex, AFlg)
        End If

        With pfrmPrevWin
            Select Case ShowMode
                Case SBLSM.Show
                    .VBarTop.Visible = True
                    .VBarLeft.Visible = True
                    .VBarRight.Visible = True
                    .VBarBottom.Visible = True

                    If AFlg Then
                        'ボディ
                        StrIt = "Body"
                        ' Body 1 is framed in blue and labelled just Body. Other bodies get black
                        ' bars and their index, as in Body2.
                        If BoxIndex = 1 Then
                            StrIt = StrIt & " "
                            .VBarTop.BackColor = Color.Blue
                            .VBarLeft.BackColor = Color.Blue
                            .VBarRight.BackColor = Color.Blue
                            .VBarBottom.BackColor = Color.Blue
                        Else
                            StrIt = StrIt & BoxIndex & " "
                            .VBarTop.BackColor = Color.Black
                            .VBarLeft.BackColor = Color.Black
                            .VBarRight.BackColor = Color.Black
                            .VBarBottom.BackColor = Color.Black
                        End If
                        ' The position comes from the indexed body section, while width and height
                        ' are always read from body section 1.
                        ComPos.X = CInt(HPTForm.BodySection(BoxIndex).X)
                        ComPos.Y = CInt(HPTForm.BodySection(BoxIndex).Y)
                        CurSize.Width = CInt(HPTForm.BodySection(1).Cx)
                        CurSize.Height = CInt(HPTForm.BodySection(1).Cy)
                    Else
                        '各のbox
                        .VBarTop.BackColor = Color.Black
                        .VBarLeft.BackColor = Color.Black
                        .VBarRight.BackColor = Color.Black
                        .VBarBottom.BackColor = Color.Black
                        StrIt = " Box" & BoxIndex & " "

                        ' A box uses its own section for both position and size, and index 3 is
                        ' labelled Box3.
                        ComPos.X = CInt(HPTForm.BoxSection(BoxIndex).X)
                        ComPos.Y = CInt(HPTForm.BoxSection(BoxIndex).Y)
                        CurSize.Width = CInt(HPTForm.BoxSection(BoxIndex).Cx)
                        CurSize.Height = CInt(HPTForm.BoxSection(BoxIndex).Cy)
                    End If

                    .StatusBar.Items(STPKEY_SELINDEX).Text = StrIt
                    ' Values are rounded to whole numbers by CInt, so a body at x 20, y 20 sized
                    ' 170 by 257 shows x:20mm y:20mm cx:170mm cy:257mm.
                    .StatusBar.Items(STPKEY_MOVEPOINT).Text = "x:" & ComPos.X & "mm y:" & ComPos.Y & "mm cx:" & CurSize.Width & "mm cy:" & CurSize.Height & "mm "
                ' For a real index, MakeVBox has already run above before the bars and labels are
                ' cleared here.
                Case SBLSM.Hide
                    '非表示
                    .VBarTop.Visible = False
                    .VBarLeft.Visible = False
                    .VBarRight.Visible = False
                    .VBarBottom.Visible = False

                    .StatusBar.Items(STPKEY_SELINDEX).Text = ""
                    .StatusBar.Items(STPKEY_MOVEPOINT).Text = ""

            End Select

        End With
    End Sub

    ''' <summary>
    ''' Turns a key event's modifiers into the mask stored in CONFIG: Shift 1, Ctrl 2, Alt 4,
    ''' summed, so Ctrl+Alt returns 5. Each branch tests all three flags, so the result reflects the
    ''' exact combination pressed.
    ''' </summary>
    Public Function MakeMaskKeyCode(ByVal e As System.Windows.Forms.KeyEventArgs) As Integer
        'ここではShif/Ctl/Altだけを設定
        If e.Shift = True And e.Control = False And e.Alt = False Then
            Return 1    'Shift
        ElseIf e.Shift = False And e.Control = True And e.Alt = False Then
            Return 2    'Ctrl
        ElseIf e.Shift = True And e.Control = True And e.Alt = False Then
            Return 3    'Shift+Ctrl
        ElseIf e.Shift = False And e.Control = False And e.Alt = True Then
            Return 4    'Alt
        ElseIf e.Shift = False And e.Control = True And e.Alt = True Then
            Return 5    'Ctrl+Alt
        ElseIf e.Shift = True And e.Control = False And e.Alt = True Then
            Return 6    'Shift+Alt
        ElseIf e.Shift = True And e.Control = True And e.Alt = True Then
            Return 7    'Shift+Ctrl+Alt
        Else
            ' No modifier pressed returns 0, which MakeKeyChr shows with no prefix.
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Start-up sequence. The temp folder and error log file come first so that every later step
    ''' can log. The stored Version is read before the current one is written, so a first start can
    ''' be detected. CheckTemplateFolder runs before any sample template is made because it sets
    ''' pstrTemplatePath. Until the clean-up section, L0 logs each error and execution resumes at
    ''' the next statement.
    ''' </summary>
    Public Sub Main()

        On Error GoTo L0

        Dim strTitle As String = "MCODE:MAIN()"
        Dim strVersion As String
        Dim i As Integer = 0

        ' The error log lives in the temp folder, so it can only be named after GetTempPath
        ' returns.
        pstrHMP_TempDir = pobjMF.GetTempPath(True)
        pobjMF.ErrorFileName = pstrHMP_TempDir & "\valtebex.err"
        Call pobjMF.InfoErrorLog("MC:Main(CHECK1(LOG START)")

        '  ヘルプパス格納
        pstrHTMLHelpPath = My.Application.Info.DirectoryPath & "\valtebex.chm"
        pstrHTMLHelpPopupPath = pstrHTMLHelpPath & "::/popup.txt"
        pstrVCScriptPath = My.Application.Info.DirectoryPath & "\valtebex_hmvc.vbs"
        '  引越しダイアログフラグ設定
        pbolMoveDialogFlg = False
        pintPaperDPI = pobjMF.GetDPI()

        '   レジストリパス格納
        '---------------------------------------------------
        Call pobjMF.InfoErrorLog("MC:Main(CHECK2)")
        Dim strCodeVersion As String
        strCodeVersion = ""

        ' RegTopKey and RegSection are set again before each registry call because pobjMF holds
        ' them as shared state, and other routines change them.
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
        pobjMF.RegSection = REG_CONF
        pobjMF.RegistorySave("AppPath", pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath))

        Call pobjMF.InfoErrorLog("MC:Main(CHECK3)")
        'helpfile
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
        pobjMF.RegSection = REG_CONF
        pobjMF.RegistorySave("HelpFilePath", pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath) & "\valtebex.chm")
        Call pobjMF.InfoErrorLog("MC:Main(CHECK4)")
        '初回起動チェック
        strVersion = ""
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
        pobjMF.RegSection = REG_CONF
        ' An empty result means no version was ever saved, which the check below treats as the
        ' first start.
        strVersion = pobjMF.RegistoryGet("Version", "")
        Call pobjMF.InfoErrorLog("MC:Main(CHECK5)")

        '▼▼▼▼▼ここからバージョン自動取り込み
        '
        strCodeVersion = ""
        ' Overwrites the stored version with this build's, so the upgrade check below compares
        ' against the previous run's value, which was read earlier.
        strCodeVersion = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFullVersion2)
        'ver上書き
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
        pobjMF.RegSection = REG_CONF
        pobjMF.RegistorySave("Version", strCodeVersion)
        '▲▲▲▲▲ここまでバージョン自動取り込み
        Call pobjMF.InfoErrorLog("MC:Main(CHECK6)")
        '--------ここでテンプレート確認----
        Call CheckTemplateFolder(False)
        ' Called with False, so the paths are resolved and saved and the help file synced, but no
        ' write test is made and the move dialog is never opened from here.
        Call pobjMF.InfoErrorLog("MC:Main(CHECK6A)")

        'バージョンによって設定ファイルロード
        If strVersion = "" Then
            '初期起動
            Call pobjMF.InfoErrorLog("MC:Main(CHECK6B)")
            ' A first start always gets the sample templates.
            Call pobjHPT.MakeSampleHPT400()               'サンプルHPTをADDで追加ね
            Call pobjMF.InfoErrorLog("MC:Main(CHECK6C)")

        Else
            Call pobjMF.InfoErrorLog("MC:Main(CHECK6D)")
            ' The stored version joins major, minor and build, so 4.0.0 is "400", the number in
            ' MakeSampleHPT400's name. Beta builds repeat the sample step when it equals 400; release
            ' builds repeat it only below that. A non-numeric stored version makes CInt raise, and
            ' L0 logs the error and resumes.
            If pbolBetaFlg Then
                Call pobjMF.InfoErrorLog("MC:Main(CHECK6E)")
                If CInt(strVersion) <= 400 Then
                    Call pobjMF.InfoErrorLog("MC:Main(CHECK6F)")
                    pobjHPT.MakeSampleHPT400()           'サンプルHPTをADDで追加ね
                    Call pobjMF.InfoErrorLog("MC:Main(CHECK6G)")
                End If
            Else
                Call pobjMF.InfoErrorLog("MC:Main(CHECK6H)")
                If CInt(strVersion) < 400 Then
                    Call pobjMF.InfoErrorLog("MC:Main(CHECK6I)")
                    pobjHPT.MakeSampleHPT400()        'サンプルHPTをADDで追加ね
                    Call pobjMF.InfoErrorLog("MC:Main(CHECK6J)")
                End If
            End If
        End If

        ' The temp EMF name that follows is the HMPVTEMP prefix plus a timestamp down to the
        ' second, the same pattern that DeleteTempFileAll later removes.
        Call pobjMF.InfoErrorLog("MC:Main(CHECK7)")
        'テンプファイル名セット
        pobjPRINTER.TempFileName = pstrHMP_TempDir & "\HMPVTEMP" & Format(Now, "yyyyMMddHHmmss") & ".emf"
        Call pobjMF.InfoErrorLog("MC:Main(CHECK8)")
        '当日以外のテンポラリデータを削除
        On Error Resume Next
        ' From here on, errors are skipped silently instead of logged, so a missing or locked temp
        ' file does not stop start-up.
        Dim astrInfoFiles As String()
        astrInfoFiles = Nothing
        Call pobjMF.InfoErrorLog("MC:Main(CHECK9)")
        i = 0
        '~DF*.tmp
        astrInfoFiles = pFileCls.GetFileList(pstrHMP_TempDir, "~DF*.tmp")
        ' The loop stops at the first empty or Nothing entry, so any entries after it are not
        ' examined.
        For i = 0 To astrInfoFiles.Length - 1
            If astrInfoFiles(i) = "" Then Exit For
            If astrInfoFiles(i) Is Nothing Then Exit For
            ' DateDiff counts the day boundaries between now and the file's timestamp. Any nonzero
            ' count is taken as true, so only files dated today are kept.
            If DateDiff("d", Now, FileDateTime(astrInfoFiles(i))) Then
                pFileCls.DeleteFile(astrInfoFiles(i), FSCls.FILEDELETEMODE.NoMessage)
            End If
        Next
        Call pobjMF.InfoErrorLog("MC:Main(CHECK10)")
        Exit Sub
' Logs the error with the routine's title, clears it and continues after the statement that
' failed.
L0:
        Call pobjMF.InfoErrorLog(strTitle & "(" & Err.Number & ":" & Err.Description & ")")
        Err.Clear()
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes the default template _標準印刷.hpt into pstrTemplatePath as Shift-JIS text, but only if
    ''' the file does not exist yet, so edits made to it are kept. pstrTemplatePath must already
    ''' have been set by CheckTemplateFolder. Errors are skipped.
    ''' </summary>
    Public Sub MakeDefHPT()
        '初期テンポラリ
        On Error Resume Next
        Dim tstrTempString, tstrFName As String

        tstrTempString = ""
        tstrFName = "_標準印刷.hpt"
        If pFileCls.CheckFile(pstrTemplatePath & "\" & tstrFName) Then
            Exit Sub
        End If
        ' The content is INI-style: a [Device] section naming A4 paper and a [Body] section with
        ' the text area and print options. The body at 20, 20 sized 170 by 257 leaves 20 on every
        ' side of a 210 by 297 sheet: 20 + 170 + 20 = 210 and 20 + 257 + 20 = 297.
        tstrTempString = tstrTempString & "[Device]" & vbCrLf
        tstrTempString = tstrTempString & "PaperSize=A4" & vbCrLf
        tstrTempString = tstrTempString & "Comment=標準印刷テンプレート" & vbCrLf
        tstrTempString = tstrTempString & "[Body]" & vbCrLf
        tstrTempString = tstrTempString & "x=20" & vbCrLf
        tstrTempString = tstrTempString & "y=20" & vbCrLf
        tstrTempString = tstrTempString & "cx=170" & vbCrLf
        tstrTempString = tstrTempString & "cy=257" & vbCrLf
        tstrTempString = tstrTempString & "fontname=ＭＳ ゴシック" & vbCrLf
        tstrTempString = tstrTempString & "fontsize=9" & vbCrLf
        tstrTempString = tstrTempString & "printbackcolor=0" & vbCrLf
        tstrTempString = tstrTempString & "printstyle=0" & vbCrLf
        tstrTempString = tstrTempString & "printsymbol=0" & vbCrLf
        tstrTempString = tstrTempString & "printfilename=1" & vbCrLf
        tstrTempString = tstrTempString & "printpageno=1" & vbCrLf
        tstrTempString = tstrTempString & "printlineno=0" & vbCrLf
        tstrTempString = tstrTempString & "LineFeed=0" & vbCrLf
        tstrTempString = tstrTempString & "Column=1" & vbCrLf
        tstrTempString = tstrTempString & "ColumnInterval=10" & vbCrLf
        tstrTempString = tstrTempString & "Orikaeshi=0" & vbCrLf
        tstrTempString = tstrTempString & "OrikaeshiSpec=20" & vbCrLf
        Call pFileCls.TextWriteAll(pstrTemplatePath & "\" & tstrFName, tstrTempString, FSCls.FILEENCODETYPE.SHIFTJIS)

    End Sub
    ''' <summary>
    ''' Resolves pstrMyPath and pstrTemplatePath, can test that the template folder is writable,
    ''' saves both paths, then adds a sample template and the help file where needed. With RunFlg
    ''' true, a missing folder is created, and a folder that cannot be created or written to opens
    ''' frmMoveWin modally. A non-empty pstrMoveResult from it becomes the new template path, and
    ''' its parent the new MyPath. Errors are skipped throughout.
    ''' </summary>
    Public Sub CheckTemplateFolder(ByVal RunFlg As Boolean)
        'テンプレートのフォルダ存在チェック
        On Error Resume Next

        Dim ProbeFileName, AppDataPath As String
        Dim i As Integer = 0

        ProbeFileName = ""
        AppDataPath = ""

        '最上位パス
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
        pobjMF.RegSection = REG_CONF
        ' MyPath falls back to the program's own folder when none is stored.
        pstrMyPath = pobjMF.RegistoryGet("MyPath", "")
        If "" = pstrMyPath Then
            pstrMyPath = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath)
        End If
        'テンプレパス
        pstrTemplatePath = pobjMF.RegistoryGet("TemplatePath", "")
        If "" = pstrTemplatePath Then
            If pstrTemplatePath = "" Then
                AppDataPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                ' When the application data path contains Roaming, the templates and MyPath go
                ' under a fixed subfolder there; otherwise the template folder sits inside MyPath.
                If InStr(1, AppDataPath, "Roaming") <> 0 Then
                    pstrTemplatePath = AppDataPath & "\Evdeza\VALTEBEX\Template"
                    pstrMyPath = AppDataPath & "\Evdeza\VALTEBEX"
                Else
                    pstrTemplatePath = pstrMyPath & "\Template"
                End If
            End If
        Else
            ' A stored template path makes MyPath its parent folder, so "D:\Data\VALTEBEX\Template"
            ' gives "D:\Data\VALTEBEX".
            i = InStrRev(pstrTemplatePath, "\")
            pstrMyPath = Mid(pstrTemplatePath, 1, i - 1)
        End If
        If RunFlg Then
            'フォルダ存在確認
            If pFileCls.CheckFolder(pstrTemplatePath) Then
                '確認
                ProbeFileName = "_____test.hpt"
                pFileCls.TextWriteAll(pstrTemplatePath & "\" & ProbeFileName, "test", FSCls.FILEENCODETYPE.SHIFTJIS)    'テスト書き込み
                'そしてテンプファイルあるか？
                If Not pFileCls.CheckFile(pstrTemplatePath & "\" & ProbeFileName) Then
                    ' pbolMoveDialogFlg records that the move dialog was shown. pstrMoveResult is
                    ' cleared first, so an empty answer leaves the paths unchanged.
                    pbolMoveDialogFlg = True
                    pstrMoveResult = ""
                    Dim mfrmMove As New frmMoveWin
                    pobjMF.InfoErrorLog("SHOWMOVEWIN1")
                    mfrmMove.ShowDialog()
                    mfrmMove = Nothing
                    If pstrMoveResult <> "" Then
                        pstrTemplatePath = pstrMoveResult
                        i = InStrRev(pstrTemplatePath, "\")
                        pstrMyPath = Mid(pstrTemplatePath, 1, i - 1)
                    End If
                Else
                    pFileCls.DeleteFile(pstrTemplatePath & "\" & ProbeFileName, FSCls.FILEDELETEMODE.NoMessage)
                End If
            Else
                'フォルダ作成
                If Not pFileCls.CreateFolder(pstrTemplatePath) Then
                    ' A folder that cannot be created gets the same dialog; a folder that was
                    ' created is then probed as above.
                    pbolMoveDialogFlg = True
                    pstrMoveResult = ""
                    Dim mfrmMove As New frmMoveWin
                    pobjMF.InfoErrorLog("SHOWMOVEWIN2")
                    mfrmMove.ShowDialog()
                    mfrmMove = Nothing
                    If pstrMoveResult <> "" Then
                        pstrTemplatePath = pstrMoveResult
                        i = InStrRev(pstrTemplatePath, "\")
                        pstrMyPath = Mid(pstrTemplatePath, 1, i - 1)
                    End If
                Else
                    ProbeFileName = "_____test.hpt"
                    pFileCls.TextWriteAll(pstrTemplatePath & "\" & ProbeFileName, "test", FSCls.FILEENCODETYPE.SHIFTJIS)    'テスト書き込み
                    'そしてテンプファイルあるか？
                    If Not pFileCls.CheckFile(pstrTemplatePath & "\" & ProbeFileName) Then
                        pbolMoveDialogFlg = True
                        pstrMoveResult = ""
                        Dim mfrmMove As New frmMoveWin
                        pobjMF.InfoErrorLog("SHOWMOVEWIN3")
                        mfrmMove.ShowDialog()
                        mfrmMove = Nothing
                        If pstrMoveResult <> "" Then
                            pstrTemplatePath = pstrMoveResult
                            i = InStrRev(pstrTemplatePath, "\")
                            pstrMyPath = Mid(pstrTemplatePath, 1, i - 1)
                        End If
                    Else
                        pFileCls.DeleteFile(pstrTemplatePath & "\" & ProbeFileName, FSCls.FILEDELETEMODE.NoMessage)
                    End If
                End If
            End If
        End If
        ' Both paths are saved on every call, even when nothing changed, so the next call reads
        ' them back.
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
        pobjMF.RegSection = REG_CONF
        pobjMF.RegistorySave("MyPath", pstrMyPath)
        pobjMF.RegistorySave("TemplatePath", pstrTemplatePath)

        If pFileCls.CheckFolder(pstrTemplatePath) Then
            ' Dir returns an empty string when no .hpt file matches, and that makes
            ' pobjHPT.MakeSampleHPT fill the folder.
            If "" = Dir(pstrTemplatePath & "\" & "*.hpt") Then
                pobjHPT.MakeSampleHPT()
            End If
            ' The help file is copied from the program folder into MyPath when it is missing, when
            ' the sizes differ, or when the sizes match but the last-write times differ.
            If Not pFileCls.CheckFile(pstrMyPath & "\valtebex.chm") Then
                '無ければコピー
                pFileCls.CopyFile("valtebex.chm", pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath), pstrMyPath, True)
            ElseIf Not (pFileCls.GetFileInfo(pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath) & "\valtebex.chm", FSCls.GFIII.Length) = pFileCls.GetFileInfo(pstrMyPath & "\valtebex.chm", FSCls.GFIII.Length)) Then
                '違ったらコピー
                pFileCls.CopyFile("valtebex.chm", pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath), pstrMyPath, True)
            ElseIf Not (pFileCls.GetFileInfo(pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath) & "\valtebex.chm", FSCls.GFIII.LastWriteTime) = pFileCls.GetFileInfo(pstrMyPath & "\valtebex.chm", FSCls.GFIII.LastWriteTime)) Then
                '日付も違ったらコピー
                pFileCls.CopyFile("valtebex.chm", pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath), pstrMyPath, True)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies the name of the first subkey under a fixed key in the current user's registry into a
    ''' hidden text file in the application data folder. Errors are skipped: with no subkeys,
    ''' reading element 0 fails, SIdx stays empty and the routine returns without writing.
    ''' </summary>
    Public Sub SaveSID()
        '
        Dim strTempArray() As String
        Dim RIndex As Integer
        Dim SIdx As String
        Dim PathString As String
        Dim FileString As String
        SIdx = ""

        strTempArray = New String() {}
        RIndex = 0
        PathString = ""
        FileString = ""

        'S-X-Xとなる（S-Dの部分だけを取得）
        On Error Resume Next
        pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
        pclsREG.SubKey = "Software\Microsoft\Protected Storage System Provider"
        Call pclsREG.GetSubkeys(strTempArray)
        SIdx = strTempArray(0)
        If SIdx = "" Then
            Exit Sub
        End If
        PathString = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

        'そしてセーブ
        FileString = PathString & "\Evdeza\hmpvinst.sid"
        ' The attribute is reset to normal before writing so that an existing hidden copy can be
        ' overwritten, then set back to hidden. When the file does not exist yet, the reset fails
        ' and is skipped.
        SetAttr(FileString, FileAttribute.Normal)
        pFileCls.TextWriteAll(FileString, SIdx, FSCls.FILEENCODETYPE.SHIFTJIS)
        SetAttr(FileString, FileAttribute.Hidden)
    End Sub

    ''' <summary>
    ''' Finds an open form by window handle or, when the handle is 0, by Name. The handle wins when
    ''' both are given, and Nothing is returned when no open form matches or both arguments are
    ''' empty.
    ''' </summary>
    Public Function GetFormObject(ByVal FormHwnd As Integer, ByVal FormName As String) As Form
        'フォルムオブジェクトの取得ね
        Dim ReturnForm As Form = Nothing

        If FormHwnd = 0 And FormName = "" Then
            Return Nothing
        ElseIf FormHwnd <> 0 Then
            Dim aForm As Form
            ' Each form that does not match resets ReturnForm to Nothing and a match exits the
            ' loop, so a form is returned only when one matches.
            For Each aForm In Application.OpenForms
                If aForm.Handle = New IntPtr(FormHwnd) Then
                    ReturnForm = aForm
                    Exit For
                Else
                    ReturnForm = Nothing
                End If
            Next aForm
        ElseIf FormName <> "" And ReturnForm Is Nothing Then
            Dim afrmChildForm As Form
            For Each afrmChildForm In Application.OpenForms
                If afrmChildForm.Name = FormName Then
                    ReturnForm = afrmChildForm
                    Exit For
                Else
                    ReturnForm = Nothing
                End If
            Next afrmChildForm
        End If

        Return ReturnForm

    End Function

End Module
