' Expands $(NAME) path tokens in strings and loads the setup INI into the shared psttSetup
' structure. LoadSetupIni reads the file at pstrRunPath\pstrSetupIniFilename through pobjINI and
' derives AppKey from the setup file name. It then picks InstallPath from an HKLM uninstall entry,
' from an older install found by display name, or from the still-unexpanded DefaultPath. Path-like
' values, including file, registry and menu entries, are stored as read, because LoadSetupIni
' never calls ConvMacro. ConvMacro resolves tokens from pstrSetupPath, system folders and registry
' values read through pobjMF, and its Program Files fallbacks append psttSetup.AppKey, which
' LoadSetupIni sets.
Option Strict Off
Option Explicit On

Partial Module MainCode
	
	'アプリケーションの実行パス
    'インストール情報
	

    'マクロ変換関数
    Public Function ConvMacro(ByVal BaseString As String) As String
        ' Replaces every $(NAME) with a folder taken from the setup state, the registry or the
        ' system folders. pobjMF's RegTopKey and RegSection are left at whatever was read last, so
        ' callers using pobjMF afterwards must set them again.
        Dim ret As String = ""
        Dim sp As Integer = 0
        Dim ep As Integer = 0
        Dim tmp As Integer = 0
        Dim WK As String = ""
        Dim retWk As String = ""
        Dim wk2 As String = ""

        ' Any runtime error in a lookup skips only the failing statement, so the loop keeps going
        ' and a string is still returned instead of the error reaching the caller.
        On Error Resume Next

        ret = BaseString
        Do
            ' The search restarts from the first character on every pass, so tokens are replaced
            ' left to right, and any $( text brought in by a replacement value is scanned again on
            ' the next pass.
            sp = InStr(1, ret, "$(")
            If sp = 0 Then
                Exit Do
            End If
            ep = InStr(sp, ret, ")")
            ' InStr from sp returns either a position at or after sp, or 0, so this exits only
            ' when no closing parenthesis follows; that unmatched token and everything after it
            ' are returned unchanged.
            If ep < sp Then
                Exit Do
            End If
            ' WK is the whole token with both delimiters, upper-cased, so the Case constants are
            ' compared against the full upper-case token; e.g. "$(AppPath)\x" gives sp = 1, ep =
            ' 10, length 10 - 0 = 10, so WK is "$(APPPATH)".
            WK = UCase(Mid(ret, sp, (ep - (sp - 1))))
            ' A name matching no case below is replaced by nothing, so the loop always moves past it.
            retWk = ""
            Select Case WK
                Case INIMACRO_APPPATH
                    retWk = pstrSetupPath
                Case INIMACRO_WINPATH
                    ' The Windows folder is taken as the parent of the System folder, e.g.
                    ' C:\Windows\system32 gives C:\Windows.
                    retWk = Environment.GetFolderPath(Environment.SpecialFolder.System)
                    retWk = System.IO.Path.GetDirectoryName(retWk)
                Case INIMACRO_WINSYSPATH
                    retWk = Environment.GetFolderPath(Environment.SpecialFolder.System)
                Case INIMACRO_PROGRAMFILES
                    retWk = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                Case INIMACRO_COMMONFILES
                    retWk = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)
                Case INIMACRO_HIDEMARUPATH
                    '秀丸DIR取得
                    pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
                    ' The HKLM uninstall entry is tried first, and its uninstall string is parsed
                    ' below to get the install folder.
                    pobjMF.RegSection = TorteZa.MainCode.REGSECTION_HIDEMARUPATH
                    wk2 = pobjMF.RegistoryGet(TorteZa.MainCode.REGKEY_UNINSTALLSTRING, "")
                    If wk2 = "" Then
                        ' An empty result retries the same entry under the WOW6432Node branch,
                        ' where 32-bit programs register on 64-bit Windows.
                        pobjMF.RegSection = "SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall\Hidemaru"
                        wk2 = pobjMF.RegistoryGet(TorteZa.MainCode.REGKEY_UNINSTALLSTRING, "")
                    End If
                    retWk = ""
                    If wk2 <> "" Then
                        ' The folder is everything before \hmsetup.exe, matched
                        ' case-insensitively, with a leading quote removed:
                        ' "C:\Apps\Ed\HMSETUP.EXE" /u, quotes included, gives C:\Apps\Ed. If the
                        ' string names no such file, retWk stays empty and the token is removed.
                        tmp = InStr(1, wk2, "\hmsetup.exe", CompareMethod.Text)
                        If tmp <> 0 Then
                            retWk = Left(wk2, tmp - 1)
                            If Left(retWk, 1) = Chr(34) Then
                                retWk = Mid(retWk, 2)
                            End If
                        End If
                    Else
                        '秀丸メールをインストールしている場合の対応
                        '秀丸メールのインストール先を取得
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
                        ' With no uninstall entry, the HKCU REGKEY_TURUKAMEDIR value is used
                        ' instead, with one trailing backslash dropped, so D:\Mail\ becomes
                        ' D:\Mail.
                        pobjMF.RegSection = TorteZa.MainCode.REGSECTION_HIDEMARUMAILCONFIG
                        wk2 = pobjMF.RegistoryGet(TorteZa.MainCode.REGKEY_TURUKAMEDIR, "")
                        retWk = ""
                        If wk2 <> "" Then
                            If ("\" = Right(wk2, 1)) Then
                                retWk = Left(wk2, Len(wk2) - 1)
                            Else
                                retWk = wk2
                            End If
                        Else
                            ' When neither registry value exists, the folder falls back to Program
                            ' Files plus AppKey, e.g. C:\Program Files\tool for an AppKey of tool.
                            retWk = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                            retWk = retWk & "\" & psttSetup.AppKey
                        End If
                    End If
                ' Does the same two lookups as INIMACRO_HIDEMARUPATH but in the opposite order:
                ' the HKCU value wins, and the HKLM uninstall string is the fallback.
                Case INIMACRO_HIDEMARUMAILPATH
                    '秀丸メールのインストール先を取得
                    pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
                    pobjMF.RegSection = TorteZa.MainCode.REGSECTION_HIDEMARUMAILCONFIG
                    wk2 = pobjMF.RegistoryGet(TorteZa.MainCode.REGKEY_TURUKAMEDIR, "")
                    retWk = ""
                    If wk2 <> "" Then
                        If ("\" = Right(wk2, 1)) Then
                            retWk = Left(wk2, Len(wk2) - 1)
                        Else
                            retWk = wk2
                        End If
                    Else
                        '秀丸発見
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
                        pobjMF.RegSection = TorteZa.MainCode.REGSECTION_HIDEMARUPATH
                        wk2 = pobjMF.RegistoryGet(TorteZa.MainCode.REGKEY_UNINSTALLSTRING, "")
                        retWk = ""
                        If wk2 <> "" Then
                            tmp = InStr(1, wk2, "\hmsetup.exe", CompareMethod.Text)
                            If tmp <> 0 Then
                                retWk = Left(wk2, tmp - 1)
                                If Left(retWk, 1) = Chr(34) Then
                                    retWk = Mid(retWk, 2)
                                End If
                            End If
                        Else
                            retWk = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                            retWk = retWk & "\" & psttSetup.AppKey
                        End If
                    End If
                ' The HKCU REGKEY_MACROPATH value is returned exactly as read, without trimming a
                ' trailing backslash. Without that value the uninstall folder is used, and without
                ' that, pstrSetupPath rather than a Program Files path.
                Case INIMACRO_HIDEMARU_MACROPATH
                    '秀丸マクロパス取得
                    retWk = ""
                    pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
                    pobjMF.RegSection = TorteZa.MainCode.REGSECTION_HIDEMARU_ENV
                    wk2 = pobjMF.RegistoryGet(TorteZa.MainCode.REGKEY_MACROPATH, "")
                    If wk2 <> "" Then
                        retWk = wk2
                    Else
                        '秀丸DIR取得
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
                        pobjMF.RegSection = TorteZa.MainCode.REGSECTION_HIDEMARUPATH
                        wk2 = pobjMF.RegistoryGet(TorteZa.MainCode.REGKEY_UNINSTALLSTRING, "")
                        retWk = ""
                        If wk2 <> "" Then
                            tmp = InStr(1, wk2, "\hmsetup.exe", CompareMethod.Text)
                            If tmp <> 0 Then
                                retWk = Left(wk2, tmp - 1)
                                If Left(retWk, 1) = Chr(34) Then
                                    retWk = Mid(retWk, 2)
                                End If
                            End If
                        Else
                            retWk = pstrSetupPath
                        End If
                    End If
            End Select
            ' Splices the value over the token: the text before sp, then retWk, then the text
            ' after ep. "$(APPPATH)\b.ini" with pstrSetupPath C:\S gives C:\S\b.ini.
            ret = Left(ret, (sp - 1)) & retWk & Mid(ret, (1 + ep))

        Loop
        Return ret
    End Function
	
    ''' <summary>
    ''' Fills psttSetup from the INI and returns True. It returns False when the version is not 1,
    ''' the setup file name or the first file entry is missing, or any runtime error occurs.
    ''' </summary>
    Function LoadSetupIni() As Boolean
        ' Errors such as a failed CInt, a line with too few comma fields or a failed Mid all jump
        ' to L1 and make the result False.
        On Error GoTo L1
        '戻り値は正常の場合TRUE、異常の場合FALSE
        'スカシセットアップ情報を読み込む

        Dim ArrWk As String()
        Dim itemcount As Integer
        Dim tmp As Integer
        Dim WK As String
        Dim wkoneline As String
        Dim INIPath As String
        Dim strRegValue As String = ""

        ' The INI is read from pstrRunPath, a different variable from the pstrSetupPath that
        ' ConvMacro uses for $(APPPATH).
        INIPath = pstrRunPath & "\" & pstrSetupIniFilename

        ' Version selects the parsing scheme, and an empty value is also treated as version 1.
        WK = pobjINI.GetINI(TorteZa.MainCode.INISECTION_INFO, TorteZa.MainCode.INIKEY_INFO_VER, "1", INIPath)
        If WK = "" Then
            psttSetup.Version = 1
            'ver情報がない場合は1扱いする
        Else
            ' Val takes the leading number and CInt rounds half to even: "2.5x" gives 2.5, then 2,
            ' and text with no leading digits gives 0. Any result but 1 falls to Case Else and
            ' returns False.
            psttSetup.Version = CInt(Val(WK))
        End If

        'VerはNoのみ
        Select Case psttSetup.Version
            Case 1
                'ver1 (ST6NETEXのセットアップアーカイブへのカスタマイズ)
                psttSetup.AppTitle = pobjINI.GetINI(TorteZa.MainCode.INISECTION_SETUP, TorteZa.MainCode.INIKEY_SETUP_TITLE, "", INIPath)

                psttSetup.Msg = pobjINI.GetINI(TorteZa.MainCode.INISECTION_SETUP, "Msg", "", INIPath)

                'セットアップファイル名
                psttSetup.SetupFilename = pobjINI.GetINI(TorteZa.MainCode.INISECTION_SETUP, TorteZa.MainCode.INIKEY_SETUP_SETUPFILENAME, "", INIPath)
                If psttSetup.SetupFilename <> "" Then
                    ' AppKey is the setup file name minus its last extension: tool.setup.exe gives
                    ' tool.setup, and a name with no dot is used whole.
                    tmp = InStrRev(psttSetup.SetupFilename, ".")
                    If tmp <> 0 Then
                        psttSetup.AppKey = Left(psttSetup.SetupFilename, tmp - 1)
                    Else
                        psttSetup.AppKey = psttSetup.SetupFilename
                    End If
                Else
                    Return False
                End If

                'デフォルトこのアプリケーションへのパス
                psttSetup.DefaultPath = pobjINI.GetINI(TorteZa.MainCode.INISECTION_SETUP, TorteZa.MainCode.INIKEY_SETUP_DEFPATH, "$(PROGRAMFILES)\" & psttSetup.AppKey, INIPath)
                'インストール先（秀丸パブリッシャーとHidemarnet Explorer with FTPSは旧バージョンから取得)
                pclsREG.HKey = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
                ' A True result from GetValue means the HKLM uninstall entry named by AppKey has
                ' an InstallLocation, which takes precedence over both searches below.
                pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & psttSetup.AppKey
                If pclsREG.GetValue("InstallLocation", "", strRegValue) = False Then

                    ' Only the two known titles search for an older install; any other title goes
                    ' straight to DefaultPath.
                    Select Case psttSetup.AppTitle
                        Case TorteZa.MainCode.APPTITLE_FOR_VALTEBEX
                            
                            Dim strSubKeys As String()
                            Dim intSubKeyCount As Integer
                            Dim intI As Integer
                            Dim intFoundIndex As Integer
                            Dim strUninstallString As String
                            Dim strUninstallCmd As String
                            
                            ReDim strSubKeys(-1)
                            intI = 0
                            ' intFoundIndex stays -1 when no matching uninstall entry is found.
                            intFoundIndex = -1
                            
                            strUninstallString = ""
                            strUninstallCmd = ""
                            
                            pclsREG.HKey = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
                            pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
                            ' GetSubkeys fills strSubKeys and returns the count; a zero count
                            ' skips the scan.
                            intSubKeyCount = pclsREG.GetSubkeys(strSubKeys)
                            
                            If intSubKeyCount Then
                                For intI = 0 To intSubKeyCount - 1
                                    ' Like matches names that start with ST6UNST and a space,
                                    ' followed by anything.
                                    If (strSubKeys(intI) Like "ST6UNST *") Then
                                        
                                        strRegValue = ""
                                        ' pclsREG.SubKey is repointed at each candidate, so after
                                        ' the scan it no longer names the Uninstall root.
                                        pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strSubKeys(intI)
                                        If (pclsREG.GetValue("DisplayName", "", strRegValue)) Then
                                            ' The loop does not stop at a match, so when several
                                            ' entries share the title, intFoundIndex and
                                            ' VB6UninstallKey end up taken from the last matching
                                            ' entry.
                                            If (strRegValue = psttSetup.AppTitle) Then
                                                intFoundIndex = intI
                                                psttSetup.VB6UninstallKey = strSubKeys(intI)
                                                pclsREG.GetValue(REGKEY_UNINSTALLSTRING, "", strUninstallString)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            
                            
                            
                            ' These are reset before use, so a title with no old install leaves
                            ' VB6InstallFlg False and VB6InstallPath empty.
                            psttSetup.VB6InstallFlg = False
                            psttSetup.VB6InstallPath = ""
                            If intFoundIndex <> -1 Then
                                If ("" <> strUninstallString) Then
                                    strUninstallCmd = strUninstallString
                                    intI = InStr(1, strUninstallString, Chr(34), CompareMethod.Binary)
                                    
                                    If (intI > 0) Then
                                        strUninstallString = Mid(strUninstallString, intI + 1)
                                        
                                        intI = InStr(1, strUninstallString, Chr(34), CompareMethod.Binary)
                                        ' With only one quote, everything after it is kept as the
                                        ' path.
                                        If (intI > 0) Then strUninstallString = Mid(strUninstallString, 1, intI - 1)
                                        
                                    End If
                                    ' With no backslash, intI is 0 and Mid gets length -1, which
                                    ' raises an error, so the function returns False.
                                    intI = InStrRev(strUninstallString, "\", , CompareMethod.Binary)
                                    
                                    psttSetup.VB6InstallPath = Mid(strUninstallString, 1, intI - 1)
                                    
                                    ' An old folder counts only if valtebex.dll is there. The full
                                    ' unparsed uninstall string, quotes included, goes to
                                    ' VB6UninstallCmd.
                                    If (pclsFS.CheckFile(psttSetup.VB6InstallPath & "\valtebex.dll")) Then
                                        psttSetup.VB6InstallFlg = True
                                        psttSetup.VB6UninstallCmd = strUninstallCmd
                                        psttSetup.InstallPath = psttSetup.VB6InstallPath
                                    Else
                                        psttSetup.InstallPath = psttSetup.DefaultPath
                                    End If
                                Else
                                    psttSetup.InstallPath = psttSetup.DefaultPath
                                End If
                                
                            Else
                                psttSetup.InstallPath = psttSetup.DefaultPath
                            End If
                        ' Runs the same search as the branch above, except that DisplayName is
                        ' compared with a fixed name instead of AppTitle, and a different DLL must
                        ' be present to confirm the folder.
                        Case TorteZa.MainCode.APPTITLE_FOR_HMNETEX
                            
                            Dim strSubKeys As String()
                            Dim intSubKeyCount As Integer
                            Dim intI As Integer
                            Dim intFoundIndex As Integer
                            Dim strUninstallString As String
                            Dim strUninstallCmd As String
                            
                            ReDim strSubKeys(-1)
                            intI = 0
                            intFoundIndex = -1
                            
                            strUninstallString = ""
                            strUninstallCmd = ""
                            
                            pclsREG.HKey = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
                            pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
                            intSubKeyCount = pclsREG.GetSubkeys(strSubKeys)
                            
                            If intSubKeyCount Then
                                For intI = 0 To intSubKeyCount - 1
                                    If (strSubKeys(intI) Like "ST6UNST *") Then
                                        
                                        strRegValue = ""
                                        pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strSubKeys(intI)
                                        If (pclsREG.GetValue("DisplayName", "", strRegValue)) Then
                                            If (strRegValue = "Hidemarnet Explorer") Then
                                                intFoundIndex = intI
                                                psttSetup.VB6UninstallKey = strSubKeys(intI)
                                                pclsREG.GetValue(REGKEY_UNINSTALLSTRING, "", strUninstallString)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            
                            
                            
                            psttSetup.VB6InstallFlg = False
                            psttSetup.VB6InstallPath = ""
                            If intFoundIndex <> -1 Then
                                If ("" <> strUninstallString) Then
                                    strUninstallCmd = strUninstallString
                                    intI = InStr(1, strUninstallString, Chr(34), CompareMethod.Binary)
                                    
                                    
                                    ' Unlike the branch above, there is no quote check. With no
                                    ' quote, intI is 0 and Mid from 1 keeps the whole string.
                                    strUninstallString = Mid(strUninstallString, intI + 1)
                                    
                                    intI = InStr(1, strUninstallString, Chr(34), CompareMethod.Binary)
                                    If (intI <> 0) Then
                                        strUninstallString = Mid(strUninstallString, 1, intI - 1)
                                    End If
                                    
                                    intI = InStrRev(strUninstallString, "\", , CompareMethod.Binary)
                                    
                                    psttSetup.VB6InstallPath = Mid(strUninstallString, 1, intI - 1)
                                    
                                    ' The old install is adopted, with its raw uninstall command,
                                    ' only when the expected DLL is in that folder. Otherwise the
                                    ' default path is used and VB6InstallFlg stays False.
                                    If (pclsFS.CheckFile(psttSetup.VB6InstallPath & "\hmnetex.dll")) Then
                                        psttSetup.VB6InstallFlg = True
                                        psttSetup.VB6UninstallCmd = strUninstallCmd
                                        psttSetup.InstallPath = psttSetup.VB6InstallPath
                                    Else
                                        psttSetup.InstallPath = psttSetup.DefaultPath
                                    End If
                                Else
                                    psttSetup.InstallPath = psttSetup.DefaultPath
                                End If
                                
                            Else
                                psttSetup.InstallPath = psttSetup.DefaultPath
                            End If
                        Case Else
                            psttSetup.InstallPath = psttSetup.DefaultPath
                    End Select

                Else
                    ' strRegValue holds InstallLocation as read, with no macro expansion or
                    ' trailing-backslash trimming.
                    psttSetup.InstallPath = strRegValue
                End If


                '秀丸マクロでインストールする
                WK = ""
                ' Only the exact text 0 clears AddinFlg; any other value, such as 1 or 00, sets
                ' it.
                WK = pobjINI.GetINI(TorteZa.MainCode.INISECTION_SETUP, TorteZa.MainCode.INIKEY_SETUP_HIDEMARUADDIN, "0", INIPath)
                If WK = "0" Then
                    psttSetup.AddinFlg = False
                Else
                    psttSetup.AddinFlg = True
                End If
                WK = ""

                'スタートアップへのショートカットリンクアイコンをインストールする
                psttSetup.StartupInfo = pobjINI.GetINI(TorteZa.MainCode.INISECTION_SETUP, TorteZa.MainCode.INIKEY_SETUP_STARTUP, "", INIPath)


                psttSetup.PublisherName = pobjINI.GetINI(TorteZa.MainCode.INISECTION_SETUP, TorteZa.MainCode.INIKEY_SETUP_PUBLISHERNAME, "", INIPath)

                'ショートカットアイコンのインストール
                psttSetup.ShortcutInfo = pobjINI.GetINI(TorteZa.MainCode.INISECTION_SETUP, TorteZa.MainCode.INIKEY_SETUP_SHORTCUTINFO, "", INIPath)

                'ファイル群の取得
                itemcount = 1
                ' Reads INIKEY_FILES_FILE plus 1, 2, and so on, until the first empty value or
                ' MAXSETUPFILES. A gap ends the list, so any later numbers are ignored, and an
                ' empty first entry fails the whole load.
                Do
                    WK = pobjINI.GetINI(TorteZa.MainCode.INISECTION_FILES, TorteZa.MainCode.INIKEY_FILES_FILE & CStr(itemcount), "", INIPath)

                    If WK = "" Then
                        If itemcount = 1 Then
                            Return False
                        Else
                            Exit Do
                        End If
                    End If
                    ' Split does not handle quoting, so a field must not contain a comma. A line
                    ' needs at least four fields, and fewer fields or a non-numeric third or
                    ' fourth field raise an error that returns False. Any extra fields are
                    ' ignored.
                    ArrWk = Split(WK, ",")
                    'ファイル名
                    psttSetup.Files(itemcount).Filename = ArrWk(0)
                    'インストールフォルダ(マクロ有り)
                    psttSetup.Files(itemcount).InstallPath = ArrWk(1)
                    'レジストリに書き込むかどうか（0=登録する、0以外=しない）
                    psttSetup.Files(itemcount).RegFlg = CInt(ArrWk(2))
                    'フォルダーが存在していない場合にコピーするかどうか　1=コピーする 0=同じファイルがある場合は上書き 2=上書きしない
                    psttSetup.Files(itemcount).CopyFlg = CInt(ArrWk(3))
                    ReDim ArrWk(-1)
                    itemcount = itemcount + 1
                Loop Until itemcount > TorteZa.MainCode.MAXSETUPFILES

                'レジストリ書き込み指示
                itemcount = 1
                Do
                    ' Registry write entries are optional: an empty first key just leaves the list
                    ' unfilled. Each entry needs six fields, and all of them, including the HKEY
                    ' value, are stored as text without conversion.
                    WK = pobjINI.GetINI(TorteZa.MainCode.INISECTION_REGS, TorteZa.MainCode.INIKEY_REGS_REG & CStr(itemcount), "", INIPath)
                    If WK = "" Then
                        Exit Do
                    End If
                    ArrWk = Split(WK, ",")
                    'レジストリのTITLE(Reg値を読み書きする時に使用)
                    psttSetup.Regs(itemcount).RegTitle = ArrWk(0)
                    'レジストリキーHKEY値
                    psttSetup.Regs(itemcount).RegHKey = ArrWk(1)
                    'レジストリキーのセクション(マクロ有)
                    psttSetup.Regs(itemcount).RegSection = ArrWk(2)
                    'レジストリキーのキー名(マクロ有)
                    psttSetup.Regs(itemcount).RegKey = ArrWk(3)
                    'レジストリキーに書き込む値(マクロ有)
                    psttSetup.Regs(itemcount).RegValue = ArrWk(4)
                    'REG_SZ、BINARY、DWORD_BIG_ENDIAN、DWORD、DWORD_LITTLE_ENDIAN, LINK、MULTI_SZ、NONE、RESOURCE_LIST
                    psttSetup.Regs(itemcount).RegType = ArrWk(5)
                    ReDim ArrWk(-1)
                    itemcount = itemcount + 1
                Loop Until itemcount > TorteZa.MainCode.MAXSETUPFILES
                'レジストリ削除指示
                itemcount = 1
                Do
                    ' Removal entries come from the same INISECTION_REGS section under
                    ' INIKEY_REGS_REMOVEREG keys and need at least two fields.
                    WK = pobjINI.GetINI(TorteZa.MainCode.INISECTION_REGS, TorteZa.MainCode.INIKEY_REGS_REMOVEREG & CStr(itemcount), "", INIPath)
                    If WK = "" Then
                        Exit Do
                    End If
                    ArrWk = Split(WK, ",")
                    'レジストリキーHKEY値
                    psttSetup.RemoveRegs(itemcount).RegHKey = ArrWk(0)
                    'レジストリキーのセクション(マクロ有)
                    psttSetup.RemoveRegs(itemcount).RegSection = ArrWk(1)
                    ' A UBound above 1 means a third field exists; with only two fields, this loop
                    ' does not set RegKey.
                    If UBound(ArrWk) > 1 Then
                        'レジストリのキー(マクロ有)
                        psttSetup.RemoveRegs(itemcount).RegKey = ArrWk(2)
                    End If
                    ReDim ArrWk(-1)
                    itemcount = itemcount + 1
                Loop Until itemcount > TorteZa.MainCode.MAXSETUPFILES

                'スタートメニュー情報の取得
                psttSetup.MenuPath = pobjINI.GetINI(TorteZa.MainCode.INISECTION_MENU, TorteZa.MainCode.INIKEY_MENU_PATH, "", INIPath)
                ReDim ArrWk(-1)
                itemcount = 1
                Do
                    wkoneline = ""
                    ' Menu items are read under INIKEY_MENU_ITEM plus 1, 2, and so on, until the
                    ' first empty value or MAXSETUPFILES, the same bound as the file list.
                    wkoneline = pobjINI.GetINI(TorteZa.MainCode.INISECTION_MENU, TorteZa.MainCode.INIKEY_MENU_ITEM & CStr(itemcount), "", INIPath)
                    If wkoneline = "" Then
                        Exit Do
                    End If
                    ArrWk = Split(wkoneline, ",")
                    ' The field count picks the form. Four fields give an enabled item, and five
                    ' add an enable field in which only 0 enables. More than five are read like
                    ' four with the rest ignored, while fewer than four raise an error that
                    ' returns False.
                    Select Case ArrWk.Length
                        Case 4
                            'タイトル
                            psttSetup.MenuItem(itemcount).Title = ArrWk(0)
                            'アプリへのパス(マクロ有)
                            psttSetup.MenuItem(itemcount).AppPath = ArrWk(1)
                            '起動コマンドライン
                            psttSetup.MenuItem(itemcount).CLine = ArrWk(2)
                            'アイコン情報
                            psttSetup.MenuItem(itemcount).IconInfo = ArrWk(3)
                            '一度もインストールされていない
                            psttSetup.MenuItem(itemcount).EnabledFlg = True
                        Case 5
                            'タイトル
                            psttSetup.MenuItem(itemcount).Title = ArrWk(0)
                            'アプリへのパス(マクロ有)
                            psttSetup.MenuItem(itemcount).AppPath = ArrWk(1)
                            '起動コマンドライン
                            psttSetup.MenuItem(itemcount).CLine = ArrWk(2)
                            'アイコン情報
                            psttSetup.MenuItem(itemcount).IconInfo = ArrWk(3)
                            'EnabledFlg(0=有効、0以外=無効)
                            If ArrWk(4) = "0" Then
                                psttSetup.MenuItem(itemcount).EnabledFlg = True
                            Else
                                psttSetup.MenuItem(itemcount).EnabledFlg = False
                            End If
                            ' MenuOpt is set only here, so it becomes 1 once any item has exactly
                            ' five fields; otherwise this function leaves it unchanged.
                            psttSetup.MenuOpt = 1
                        Case Else
                            'タイトル
                            psttSetup.MenuItem(itemcount).Title = ArrWk(0)
                            'アプリへのパス(マクロ有)
                            psttSetup.MenuItem(itemcount).AppPath = ArrWk(1)
                            '起動コマンドライン
                            psttSetup.MenuItem(itemcount).CLine = ArrWk(2)
                            'アイコン情報
                            psttSetup.MenuItem(itemcount).IconInfo = ArrWk(3)
                            '一度もインストールされていない
                            psttSetup.MenuItem(itemcount).EnabledFlg = True
                    End Select

                    ReDim ArrWk(-1)
                    itemcount = itemcount + 1
                Loop Until itemcount > TorteZa.MainCode.MAXSETUPFILES

                'render.datなどは秀丸パブリッシャーで書き込む

					
            Case Else
                Return False
        End Select

        ' Reached only when every version 1 step ran without an error or an early return.
        LoadSetupIni = True
        Exit Function
L1: 
        ' The L1 path returns False, but it does not undo the fields already stored in psttSetup
        ' before the error.
        LoadSetupIni = False
        Exit Function
    End Function
End Module
