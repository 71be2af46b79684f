' Holds the installer's shared state: constants for setup INI sections, keys and $(NAME) path
' tokens, Win32 declarations, and module-wide helper objects that other code reaches through these
' Public fields. Every routine here works through the one shared pclsREG instance, setting HKEY
' and SubKey before each read, write or delete. Each call therefore depends on the properties set
' just before it and leaves them changed for whoever uses pclsREG next. The routines set or clear
' a per-user flag from stored FTP entries, decide whether a shared library file may be deleted,
' prune per-account registry keys, create or remove a startup shortcut recorded in startup.log,
' and store or clear a machine-encrypted password. Most branches act only when the setup or passed
' title equals APPTITLE_FOR_HMNETEX.
Option Explicit On
Partial Module MainCode
    Public Const APPTITLE_FOR_TKCSYNC As String = "秀丸アドレス帳シンクロナイザ"
    Public Const APPTITLE_FOR_HMNETEX As String = "Hidemarnet Explorer with FTPS"
    Public Const APPTITLE_FOR_VALTEBEX As String = "秀丸パブリッシャー"
    Public Const APPTITLE_FOR_HMREMINDER As String = "秀丸リマインダ"
    ''' <summary>
    ''' ANSI entry point; both strings are marshalled as LPStr to match FindWindowA.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpClassName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
    Public Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Public Declare Function SendMessageTimeout Lib "user32" Alias "SendMessageTimeoutA" (ByVal hwnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByVal fuFlags As Integer, ByVal uTimeout As Integer, ByVal lpdwResult As Integer) As Integer
    Public Declare Function GetLastActivePopup Lib "user32" (ByVal hwndOwner As Integer) As Integer
    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Function IsWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Public Declare Function GetTickCount Lib "kernel32" () As Integer
    Public Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function GetWindow Lib "user32.dll" (ByVal hwnd As Integer, ByVal uCmd As Integer) As Integer

    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer

    Public Const MAXSETUPFILES As Integer = 1000
    Public Const ASMREG32NAME As String = "TorteZa2.exe"
    ''' <summary>
    ''' 秀丸エディタのパス取得用
    ''' </summary>
    Public Const REGSECTION_HIDEMARUPATH As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\Hidemaru"

    ''' <summary>
    ''' かめメーラーの設定を保持するレジストリセクション
    ''' </summary>
    Public Const REGSECTION_HIDEMARUMAILCONFIG As String = "Software\Hidemaruo\TuruKame\Config"

    ''' <summary>
    ''' かめメーラーのアンインストールパスを保持するレジストリキー
    ''' </summary>
    Public Const REGKEY_UNINSTALLSTRING As String = "UninstallString"

    ''' <summary>
    ''' かめメーラーのインストールディレクトリを保持するレジストリキー
    ''' </summary>
    Public Const REGKEY_TURUKAMEDIR As String = "TuruKameDir"

    ''' <summary>
    ''' 秀丸エディタの設定を保持するレジストリセクション
    ''' </summary>
    Public Const REGSECTION_HIDEMARU_ENV As String = "Software\Hidemaruo\Hidemaru\Env"

    ''' <summary>
    ''' 秀丸マクロディレクトリを保持するレジストリキー
    ''' </summary>
    Public Const REGKEY_MACROPATH As String = "MacroPath"

    Public Const INISECTION_PUBLIC As String = "Public"
    Public Const INISECTION_SETUP As String = "Setup"
    Public Const INISECTION_FILES As String = "Files"
    Public Const INISECTION_REGS As String = "Regs"
    Public Const INISECTION_INFO As String = "Info"
    Public Const INISECTION_MENU As String = "Menu"

    Public Const INIKEY_SETUP_TITLE As String = "Title"
    Public Const INIKEY_SETUP_DEFPATH As String = "DefaultFolder"
    Public Const INIKEY_SETUP_SETUPFILENAME As String = "SetupFilename"

    Public Const INIKEY_FILES_FILE As String = "File"

    Public Const INIKEY_REGS_REG As String = "Reg"
    Public Const INIKEY_REGS_REMOVEREG As String = "RemoveReg"

    Public Const INIKEY_SETUP_HIDEMARUADDIN As String = "HidemaruAddin"

    Public Const INIKEY_SETUP_STARTUP As String = "Startup"
    Public Const INIKEY_SETUP_PUBLISHERNAME As String = "PublisherName"
    Public Const INIKEY_SETUP_SHORTCUTINFO As String = "ShortcutIcon"

    Public Const INIKEY_INFO_VER As String = "Ver"

    Public Const INIKEY_MENU_PATH As String = "MenuPath"
    Public Const INIKEY_MENU_ITEM As String = "MenuItem"

    Public Const INIMACRO_APPPATH As String = "$(APPPATH)"
    Public Const INIMACRO_WINPATH As String = "$(WINPATH)"
    Public Const INIMACRO_WINSYSPATH As String = "$(WINSYSPATH)"
    Public Const INIMACRO_PROGRAMFILES As String = "$(PROGRAMFILES)"
    Public Const INIMACRO_COMMONFILES As String = "$(COMMONFILES)"
    Public Const INIMACRO_HIDEMARUPATH As String = "$(HIDEMARUPATH)"
    Public Const INIMACRO_HIDEMARUMAILPATH As String = "$(HIDEMARUMAILPATH)"
    Public Const INIMACRO_HIDEMARU_MACROPATH As String = "$(HIDEMARUMACROPATH)"

    Public pstrRunPath As String
    Public pstrSetupPath As String

    ''' <summary>
    ''' Standard Win32 message numbers and SendMessageTimeout flags, given as plain Integers for the
    ''' Declare signatures above.
    ''' </summary>
    Public Const WM_USER As Integer = 1024
    Public Const WM_CLOSE As Integer = 16
    Public Const WM_COMMAND As Integer = &H111
    Public Const SMTO_ABORTIFHUNG As Integer = 2
    Public Const SMTO_BLOCK As Integer = &H1

    ''' <summary>
    ''' Created when the module is first used and shared by all callers, so registry state set on
    ''' pclsREG in one routine is still present in the next.
    ''' </summary>
    Public pobjMF As New MyFunction

    Public pobjINI As New inicls
    Public pclsCOM As New COMCls
    Public pclsSYSTEM As New clsSystem
    Public pclsREG As New REGCls
    Public pclsFS As New FSCls
    Public pclsCTL As New clsControl
    Public pstrHidemaruPath As String
    Public pstrHidemaruMailPath As String
    Public pstrSetupIniFilename As String
    Public pstrSetupLogFilename As String
    Public pintAllFileSize As Integer

    Public pbolCopyResult As Boolean
    Public pbolOverWriteFlg As Boolean
    Public pintOverWriteResult As Integer
    Public pbolUninstallFlg As Boolean
    Public psttSetup As SetupIni
    Public strAsmPath As String
    Public pstrMyFilename As String
    Public pbolX64Flg As Boolean
    Public pbolMakeFolderFlg As Boolean = False
    Public pstrSystemFolder As String
    Public pstrTempFolder As String
    Public pintScaleW As Double = 1
    Public pstrAsmReg32Path As String
    Public pstrORGSetupFilePath As String
    Public pstrLogHead As String

    ''' <summary>
    ''' HOST_USERSの下にSkyDriveにログインしたサブキーが有る場合
    ''' Hidemaruoキーの下にHmnetEx\Config\SkyDriveHostFlgが1で作成され、フラグが立つ
    ''' </summary>
    Public Sub SetSkyDriveFlg()
        Dim lngRet As Integer
        Dim strArySubKey() As String
        Dim strArySubKeysCU() As String
        Dim lngSkyDrives As Integer
        Dim bolFound As Boolean
        Dim intcnt As Integer
        Dim intServerType As Integer

        'HOST_USERの下にSkyDriveにログインしたサブキーが有る場合
        'Hidemaruoキーの下にHmnetEx\Config\SkyDriveHostFlgが1で作成され、フラグが立つ
        'ログオン中の全ユーザーのレジストリサブキーを取得
        pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_USERS
        pclsREG.SubKey = ""
        lngRet = pclsREG.GetSubkeys(strArySubKeysCU)
        ReDim strArySubKey(lngRet)
        For lngSkyDrives = 0 To strArySubKeysCU.Length - 1
            ' InStr matches anywhere in the name, so any hive whose name contains S-1-5-21,
            ' including names with a suffix after the SID, passes and is probed the same way;
            ' other well-known SIDs are skipped.
            If InStr(1, strArySubKeysCU(lngSkyDrives), "S-1-5-21", CompareMethod.Text) <> 0 Then

                pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_USERS

                pclsREG.SubKey = strArySubKeysCU(lngSkyDrives) & "\Software\Hidemaruo\HmnetEx\FTP"
                strArySubKey = Nothing
                lngRet = pclsREG.GetSubkeys(strArySubKey)
                ' Users with no subkeys under the FTP path are left untouched: the flag is neither
                ' set nor removed for them.
                If lngRet <> 0 Then
                    bolFound = False
                    For intcnt = 0 To strArySubKey.Length - 1
                        pclsREG.SubKey = strArySubKeysCU(lngSkyDrives) & "\Software\Hidemaruo\HmnetEx\FTP\" & strArySubKey(intcnt)
                        ' Reset before each read so a value left from the previous entry can't
                        ' carry over; for example, entries with ServerType 1 and then 2 stop the
                        ' loop at the second one and the flag is set to 1.
                        intServerType = 0
                        pclsREG.GetValue("ServerType", 0, intServerType)
                        If intServerType = 2 Then
                            bolFound = True
                            Exit For
                        End If
                    Next
                    If bolFound = True Then
                        pclsREG.SubKey = strArySubKeysCU(lngSkyDrives) & "\Software\Hidemaruo\HmnetEx\Config"
                        pclsREG.SetValue("SkyDriveHostFlg", 1)

                    Else 'フラグを落とす
                        ' When no entry has ServerType 2, the flag is removed so an earlier 1
                        ' doesn't remain.
                        pclsREG.SubKey = strArySubKeysCU(lngSkyDrives) & "\Software\Hidemaruo\HmnetEx\Config"
                        pclsREG.DeleteKey("SkyDriveHostFlg")
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' アプリケーションが使用中のSK.lib.dllは削除対象から除外する
    ''' </summary>
    Public Function IsDeleteSKLIB(ByVal TargetPath As String) As Boolean
        Dim lngHM As Integer = 0
        Dim lngSub As Integer = 0
        Dim strArySubKeys() As String = Nothing
        Dim intcnt As Integer = 0
        Dim strFilename As String = ""
        Dim strRegPath As String = ""
        Dim intLenCnt As Integer = 0
        Dim strTargetPath As String
        Dim intSKCnt As Integer

        ' Returns False to keep the file only when some HKLM uninstall entry stores the same
        ' folder in its sk.lib.dll value; every other case returns True.
        Select Case psttSetup.AppTitle
            Case APPTITLE_FOR_HMNETEX
                strTargetPath = LCase(TargetPath)
                intSKCnt = InStr(1, strTargetPath, "sk.lib.dll", CompareMethod.Text)
                If intSKCnt <> 0 Then
                    ' Cuts the path just before the separator ahead of the file name; for
                    ' c:\app\sk.lib.dll InStr gives 8, so the first 6 characters, c:\app, are
                    ' kept.
                    strTargetPath = Mid$(strTargetPath, 1, intSKCnt - 2)
                    ' Removes one more trailing backslash if one remains, so the folder compares
                    ' in the same no-trailing-separator form that SetSKLIB stores.
                    If "\" = Mid$(strTargetPath, Len(strTargetPath), 1) Then
                        strTargetPath = Mid$(strTargetPath, 1, Len(strTargetPath) - 1)
                    End If

                    With pclsREG
                        .HKEY = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
                        .SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
                        lngHM = .GetSubkeys(strArySubKeys)

                        ' Every subkey under HKLM Uninstall is checked, and the first
                        ' case-insensitive match ends the search with False.
                        For intcnt = 0 To lngHM - 1
                            .SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strArySubKeys(intcnt)
                            .GetValue("sk.lib.dll", "", strFilename)

                            If LCase$(strFilename) = LCase$(strTargetPath) Then
                                Return False
                            End If
                        Next
                    End With
                Else
                    Return True
                End If
            Case Else
                Return True
        End Select
        Return True
    End Function
    Public Sub SetSKLIB(ByVal AppTitle As String, ByVal SetupPath As String)
        ' The branch tests psttSetup.AppTitle, not the AppTitle parameter; the parameter only
        ' names the uninstall subkey.
        Select Case psttSetup.AppTitle
            Case APPTITLE_FOR_HMNETEX
                With pclsREG
                    .HKEY = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
                    .SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & AppTitle
                    ' Writes the value that IsDeleteSKLIB compares against, so SetupPath must be
                    ' the folder without a trailing backslash for a later match to succeed.
                    .SetValue("sk.lib.dll", SetupPath)
                End With
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' リグレス中に使用されているCLIPありキーと同じキーが存在する場合に削除対象から外す。
    ''' </summary>
    Public Sub RemoveRegSKLIB(ByVal SIDKeys() As String)
        ' Any failing registry step is skipped and execution continues with the next statement, so
        ' missing keys never stop the cleanup.
        On Error Resume Next
        Dim lngHM As Integer = 0
        Dim lngSub As Integer = 0
        Dim strArySubKeys() As String = Nothing
        Dim intcnt As Integer = 0
        Dim intLoop As Integer = 0
        Dim strFilename As String = ""
        Dim strRegPath As String = ""
        Dim strHex As String = ""
        Dim intLenCnt As Integer = 0
        Dim lngRet As Integer

        '!!CLIPあり
        Select Case psttSetup.AppTitle
            Case APPTITLE_FOR_HMNETEX
                ' The name of the per-account child key to remove is produced by
                ' pclsSYSTEM.MakeMD5Key from a fixed input, and only for the APPTITLE_FOR_HMNETEX
                ' title.
                strHex = pclsSYSTEM.MakeMD5Key("00000000440E0D7F")
        End Select

        '共有削除レジストリセクション
        Dim strHmnetExSection As String = "Software\Hidemaruo"     '設定用
        Dim strSkLivesSection As String = "Software\Hidemaruo\SK.Live" 'アカウント
        Dim strSkLiveAccountSection As String = "Software\Hidemaruo\SK.Live\Account" 'アカウント

        Dim strArySubKeysCU() As String = Nothing
        Dim strArraySubKey() As String
        Dim strArraySubKeyAccount() As String

        Dim lngSub1 As Integer
        Dim lngSub1a As Integer

        Dim lngSub0 As Integer
        Dim lngSub0a As Integer
        'C/Uに対する処理

        lngHM = 0
        lngSub = 0
        lngSub0 = 0

        lngSub1 = 0
        lngSub1a = 0
        strArraySubKey = Nothing
        ReDim strArraySubKey(0)
        ' Current user first: each account loses the strHex child and is deleted if it has no
        ' subkeys left. Then Account and finally SK.Live are removed if empty. This bottom-up
        ' order matters because a parent is only checked after its children are pruned.
        With pclsREG
            .HKEY = REGCls.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = strSkLiveAccountSection
            lngSub = .GetSubkeys(strArySubKeysCU)
            If lngSub <> 0 Then
                For lngSub1 = 0 To lngSub - 1
                    .SubKey = strSkLiveAccountSection & "\" & strArySubKeysCU(lngSub1)

                    ' Example: account X has the single child strHex; after this delete GetSubkeys
                    ' returns 0, so X itself is deleted below.
                    .DeleteSubKey(strHex)
                    strArraySubKey = Nothing
                    lngRet = .GetSubkeys(strArraySubKey)
                    'lngSub = 0になっている場合キーを削除
                    If lngRet = 0 Then
                        .SubKey = strSkLiveAccountSection
                        .DeleteSubKey(strArySubKeysCU(lngSub1))
                    End If
                Next
            End If

            '!!HM.Live/Accountがなくなった場合↓を削除
            .SubKey = strSkLiveAccountSection
            ' Cleared before enumerating again so the count reflects Account after the account
            ' deletions above.
            strArySubKeysCU = Nothing
            lngSub = .GetSubkeys(strArySubKeysCU)
            If lngSub = 0 Then
                .SubKey = strSkLivesSection
                .DeleteSubKey("Account")
            End If

            '!!HM.Liveがなくなった場合↓を削除
            .SubKey = strSkLivesSection
            strArySubKeysCU = Nothing
            lngSub = .GetSubkeys(strArySubKeysCU)
            If lngSub = 0 Then
                .SubKey = strHmnetExSection
                .DeleteSubKey("SK.Live")
            End If

            ' SIDKeys holds hive names under HKEY_USERS, and the same three-level pruning is
            ' repeated for each one; a Nothing array skips this part.
            If SIDKeys Is Nothing = False Then
                '対象となるFP(S-1-5-21.....を取得する)
                .HKEY = REGCls.REGTOPKEY.HKEY_USERS

                For lngSub0 = 0 To SIDKeys.Length - 1

                    'ユーザー数分繰り返し処理を行う
                    .SubKey = SIDKeys(lngSub0) & "\" & strSkLiveAccountSection
                    ' A user whose hive has no account subkeys skips the per-account step but
                    ' still gets the empty-parent checks below.
                    lngSub = .GetSubkeys(strArySubKeysCU)
                    'SK.Live\Accountが存在すれば、その名前をキーにしたサブキーを削除する
                    If lngSub <> 0 Then
                        For lngSub1 = 0 To lngSub - 1
                            .SubKey = SIDKeys(lngSub0) & "\" & strSkLiveAccountSection & "\" & strArySubKeysCU(lngSub1)
                            .DeleteSubKey(strHex)
                            strArraySubKey = Nothing
                            lngRet = .GetSubkeys(strArraySubKey)
                            'lngSub = 0になっている場合キーを削除
                            If lngRet = 0 Then
                                .SubKey = SIDKeys(lngSub0) & "\" & strSkLiveAccountSection
                                .DeleteSubKey(strArySubKeysCU(lngSub1))
                            End If
                        Next
                    End If

                    .SubKey = SIDKeys(lngSub0) & "\" & strSkLiveAccountSection
                    strArySubKeysCU = Nothing
                    lngSub = .GetSubkeys(strArySubKeysCU)
                    If lngSub = 0 Then
                        .SubKey = SIDKeys(lngSub0) & "\" & strSkLivesSection
                        .DeleteSubKey("Account")
                    End If

                    .SubKey = SIDKeys(lngSub0) & "\" & strSkLivesSection
                    strArySubKeysCU = Nothing
                    lngSub = .GetSubkeys(strArySubKeysCU)
                    If lngSub = 0 Then
                        .SubKey = SIDKeys(lngSub0) & "\" & strHmnetExSection
                        .DeleteSubKey("SK.Live")
                    End If
                Next
            End If
        End With
    End Sub
    Public Sub StartupFunction(ByVal Mode As Integer, ByVal Param As String)
        ' An empty parameter does nothing. Mode 1 deletes what mode 0 made; an unknown mode does nothing.
        If Param = "" Then
            Exit Sub
        End If

        Select Case Mode
            Case 0 'StartupSetting
                Dim strParam() As String
                Dim strLogFilename As String

                ' Param is unquoted and split on commas; the first four fields are passed in order
                ' to MakeShortCutMenu for the current user's Startup folder.
                strParam = Split(pobjMF.CutQuote(Param), ",")
                Dim strCmdLine As String = ""
                pclsFS.MakeShortCutMenu(FSCls.MSCMMM.CURRENTUSERS_STARTUP, "", strParam(0), strParam(1), strParam(2), strParam(3), True, strCmdLine)
                strLogFilename = My.Application.Info.DirectoryPath & "\startup.log"
                ' strCmdLine is saved to startup.log beside the executable, and mode 1 reads that
                ' file back as the path to delete, so both modes rely on the same log location.
                pclsFS.TextFileWrite(strLogFilename, strCmdLine, False, FSCls.FILEENCODETYPE.SHIFTJIS)
            Case 1
                ' The shortcut that startup.log beside the executable names is deleted, then the log.
                Dim strLogFilename As String = My.Application.Info.DirectoryPath & "\startup.log"
                If pclsFS.CheckFile(strLogFilename) = True Then
                    pclsFS.DeleteFile(pclsFS.TextFileReadAll(strLogFilename, FSCls.FILEENCODETYPE.SHIFTJIS), FSCls.FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(strLogFilename, FSCls.FILEDELETEMODE.NoMessage)
                End If
        End Select
    End Sub
    Public Sub SaveSWPass(ByVal AppTitle As String, ByVal Password As String)

        Try
            Dim strFilename As String = ""
            ' The local declaration hides the module-level pstrSystemFolder, so the module field
            ' is not updated by this call.
            Dim pstrSystemFolder As String = ""
            Dim decryptedimgData As Byte()
            Dim encryptedimgData As Byte()

            ' An empty title or password returns without writing anything.
            If AppTitle = "" Then
                Exit Sub
            End If
            If Password = "" Then
                Exit Sub
            End If

            pstrSystemFolder = pclsSYSTEM.GetSpecialFolder(clsSystem.GSF.SystemFolder, True)
            Select Case AppTitle
                Case APPTITLE_FOR_HMNETEX
                    strFilename = "\HEInst.pdb"
            End Select

            strFilename = pstrSystemFolder & strFilename

            ' The password is encoded as UTF-8 and protected with machine scope and no extra
            ' entropy, so it can be unprotected on this machine regardless of which user runs the
            ' code.
            decryptedimgData = System.Text.Encoding.UTF8.GetBytes(Password)
            encryptedimgData = System.Security.Cryptography.ProtectedData.Protect(decryptedimgData _
                            , Nothing, System.Security.Cryptography.DataProtectionScope.LocalMachine)

            ' Any existing file is removed before the new bytes are written; the Try block
            ' discards every exception, so a failed write leaves no trace to the caller.
            If pclsFS.CheckFile(strFilename) = True Then
                pclsFS.DeleteFile(strFilename, FSCls.FILEDELETEMODE.NoMessage)
            End If

            My.Computer.FileSystem.WriteAllBytes(strFilename, encryptedimgData, False)

        Catch ex As Exception

        End Try
    End Sub
    Public Sub ClearSWData(ByVal AppTitle As String)
        ' Uses the module-level pstrSystemFolder, so that field must already be filled before this
        ' is called.
        Dim strLogFilename As String = ""
        Dim strUninstallkeyName As String = ""
        Dim strShellFilename As String = ""

        ' Only the APPTITLE_FOR_HMNETEX title sets the file and registry targets.
        Select Case AppTitle
            Case APPTITLE_FOR_HMNETEX
                strLogFilename = pstrSystemFolder & "\HEInst.dat"
                strShellFilename = "Software\Hidemaruo\hmnetex\Config"
                strUninstallkeyName = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\hmnetex"
        End Select

        If pclsFS.CheckFile(strLogFilename) = True Then
            pclsFS.DeleteFile(strLogFilename, FSCls.FILEDELETEMODE.NoMessage)
        End If

        'UninstKey
        With pclsREG
            ' The UninstallKey entry is removed from two HKEY_CURRENT_USER locations, the
            ' application's Config key and its Uninstall path, each after resetting HKEY and
            ' SubKey on the shared object.
            .HKEY = REGCls.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = strShellFilename
            .DeleteKey("UninstallKey")

            .HKEY = REGCls.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = strUninstallkeyName
            .DeleteKey("UninstallKey")
        End With

    End Sub
End Module
