' Collects general Windows helper routines in one instance class: text encoding by code page, MD5
' hex digests, two ways of reversibly protecting password strings, process start and window
' lookup, shell icons, special and temp folder paths, and facts about the running file. Most
' methods stand alone. The shared part is the AES password path: ConvPassword reads the key and IV
' through GetKey, creates and stores them with SaveKey when either is missing, and turns the hex
' text into bytes with HexToByte. Several routines use On Error Resume Next or GoTo, so a failure
' there usually shows as an empty, zero or Nothing result rather than an exception.
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO
Public Class clsSystem

#Region "列挙体"
    ''' <summary>
    ''' Each value is a Windows code page number that BytesToString and StringToBytes pass straight
    ''' to Encoding.GetEncoding, so the member chosen fixes the byte layout; for example, "あ" is two
    ''' bytes under SHIFTJIS and three under UTF8.
    ''' </summary>
    Public Enum STRINGENCODETYPE
        SHIFTJIS = 932
        UTF16 = 1200
        ASCII = 20127
        JIS = 50220
        EUC = 51932
        UTF8 = 65001
    End Enum

    Public Enum FILEENCODETYPE
        SHIFTJIS = 932
        UTF16 = 1200
        ASCII = 20127
        JIS = 50220
        EUC = 51932
        UTF8 = 65001
    End Enum

    ''' <summary>
    ''' The values line up with System.Diagnostics.ProcessWindowStyle (Normal 0, Hidden 1, Minimized
    ''' 2, Maximized 3), so ShellEx and ShellEx2 can assign them to StartInfo.WindowStyle directly.
    ''' </summary>
    Public Enum SHEX
        shexWSNormal = 0
        shexWSHidden
        shexWSMinimized
        shexWSMaximized
    End Enum

    Public Enum GFBSM
        HEIGHT
        WIDTH
    End Enum

    ''' <summary>
    ''' These are flags for SHGetFileInfo, combined with Or. GetIcon needs SHGFI_ICON in the mix for
    ''' the icon handle to be filled; for example, SHGFI_ICON Or SHGFI_SMALLICON is &amp;H101 and
    ''' asks for the small icon.
    ''' </summary>
    Public Enum SHGFI
        SHGFI_SMALLICON = &H1
        SHGFI_DISPLAYNAME = &H200
        SHGFI_ICON = &H100
        SHGFI_TYPENAME = &H400
        SHGFI_OPENICON = &H2
    End Enum

    ''' <summary>
    ''' The values match members of Environment.SpecialFolder (System is 37, Startup is 7), because
    ''' GetSpecialFolder hands them to Environment.GetFolderPath unchanged.
    ''' </summary>
    Public Enum GSF
        Desktop = 0
        Favorites = 6
        ApplicationData = 26
        SystemFolder = 37
        Startup = 7
    End Enum

    ''' <summary>
    ''' The earlier members take 0 through 6, while gmfiFullVersion is fixed at 10 and
    ''' gmfiFullVersion2 follows as 11.
    ''' </summary>
    Public Enum GMFI
        gmfiVerMajor
        gmfiVerMinor
        gmfiVerBuild
        gmfiFileDescription
        gmfiLegalCopyright
        gmfiFileName
        gmfiPath
        gmfiFullVersion = 10
        gmfiFullVersion2
    End Enum

    ''' <summary>
    ''' Chooses the direction for ConvPassword and ConvPassword2; any value outside these two makes
    ''' both return "".
    ''' </summary>
    Public Enum CPCM
        ENCODE
        DECODE
    End Enum

    ''' <summary>
    ''' Selects which of the two registry values GetKey and SaveKey work on: the AES key or the
    ''' initialization vector.
    ''' </summary>
    Public Enum AESKeyMode
        Key
        Vector
    End Enum
#End Region

#Region "構造体"
    ''' <summary>
    ''' The layout mirrors the native SHFILEINFO, with fixed 260- and 80-character buffers for the
    ''' display name and type name; Marshal.SizeOf of this layout is what GetIcon passes as
    ''' cbFileInfo.
    ''' </summary>
    Private Structure SHFILEINFO
        Dim hIcon As IntPtr
        Dim iIcon As IntPtr
        Dim dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Dim szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Dim szTypeName As String
    End Structure
#End Region

#Region "API"
    ''' <summary>
    ''' Returns nonzero on success; when SHGFI_ICON is set, the icon handle lands in psfi.hIcon.
    ''' </summary>
    Private Declare Ansi Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
        ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, _
        ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr


    ''' <summary>
    ''' The ANSI entry point is used, so the title is converted to the system code page before it
    ''' reaches the window.
    ''' </summary>
    Private Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    ''' <summary>
    ''' GetClassNameA copies at most nMaxCount characters into the caller's pre-filled buffer and
    ''' returns the count copied, or 0 on failure.
    ''' </summary>
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

#End Region

#Region "パブリック関数"
    'Flamework 1.0.5 MakeMD5Key
    'MD5用キーを生成する
    '   @param[in]     TargetString     対象とする文字列
    '   @return        生成した文字列
    Public Function MakeMD5Key(ByVal TargetString As String) As String
        Dim Auth As String = TargetString
        ' The UTF-8 bytes are hashed, so the same text gives the same digest whatever code page
        ' the system uses.
        Dim B As Byte() = Encoding.UTF8.GetBytes(Auth)
        Dim Md As MD5 = MD5.Create()
        Dim V As Byte() = Md.ComputeHash(B)
        Md.Clear()
        ' BitConverter gives upper-case text such as "9A-0B-..."; lowering it and removing the
        ' dashes leaves 32 lowercase hex characters for the 16-byte hash, so "abc" gives
        ' "900150983cd24fb0d6963f7d28e17f72".
        Return BitConverter.ToString(V).ToLower.Replace("-", "")
    End Function

    'Flamework 1.2.0 ConvPassword2
    'パスワードEncode関数（System.Security使用版）
    '　@param[in]        Password        エンコード・デコード対象の文字列
    '   @param[in]        ConvMode        CPCM.ENCODE:暗号化 CPCM.DECODE:復号化
    '   @return           エンコードされた文字列
    Public Function ConvPassword2(ByVal Password As String, ByVal ConvMode As CPCM) As String
        Try

            ' An empty or Nothing string returns "" in both directions without calling the data
            ' protection API.
            If Password = "" Then Return ""

            Select Case ConvMode
                Case CPCM.ENCODE
                    Dim UTF8Bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(Password)
                    ' LocalMachine scope ties the result to this computer rather than to a user:
                    ' any account on the machine can unprotect it, and no other machine can. No
                    ' extra entropy is supplied.
                    Dim EncryptedBytes As Byte() = System.Security.Cryptography.ProtectedData.Protect( _
                                                        UTF8Bytes, Nothing,  _
                                                        System.Security.Cryptography.DataProtectionScope.LocalMachine _
                                                    )
                    Return System.Convert.ToBase64String(EncryptedBytes)

                Case CPCM.DECODE
                    ' Invalid Base64, or data protected on a different machine, throws here or in
                    ' Unprotect and ends in the Catch, which returns "".
                    Dim EncryptedBytes As Byte() = System.Convert.FromBase64String(Password)
                    Dim UTF8Bytes As Byte() = System.Security.Cryptography.ProtectedData.Unprotect( _
                                                    EncryptedBytes, Nothing, _
                                                    System.Security.Cryptography.DataProtectionScope.LocalMachine _
                                                )
                    Return System.Text.Encoding.UTF8.GetString(UTF8Bytes)

                Case Else
                    Return ""

            End Select

        Catch ex As Exception
            Return ""


        End Try

    End Function

    'ConvPassword
    'AESを使用したパスワード暗号・復号化
    '　@param[in]        Password        エンコード・デコード対象の文字列
    '   @param[in]        ConvMode        CPCM.ENCODE:暗号化 CPCM.DECODE:復号化
    '   @return           エンコードされた文字列
    Public Function ConvPassword(ByVal Password As String, ByVal ConvMode As CPCM) As String
        ' Any error from here to the end, including one raised inside GetKey, SaveKey or
        ' HexToByte, jumps to L0 and yields "".
        On Error GoTo L0

        ' A fresh RijndaelManaged has a 256-bit key size and a 128-bit block size by default, so
        ' GenerateKey and GenerateIV below yield 32 and 16 bytes.
        Dim AESObject As New RijndaelManaged
        Dim Key As String = ""
        Dim Vector As String = ""

        If Password = "" Then Return ""

        Key = Me.GetKey(AESKeyMode.Key)
        Vector = Me.GetKey(AESKeyMode.Vector)
        ' Both values are regenerated if either one is missing, and the old pair is overwritten,
        ' so text encoded under the old pair can no longer be decoded.
        If Key = "" Or Vector = "" Then

            AESObject.GenerateKey()
            AESObject.GenerateIV()

            ' BitConverter.ToString yields text such as "0A-1B-...", the form that HexToByte
            ' parses back.
            Key = BitConverter.ToString(AESObject.Key)
            Vector = BitConverter.ToString(AESObject.IV)

            SaveKey(Key, AESKeyMode.Key)
            SaveKey(Vector, AESKeyMode.Vector)

            ' Reading the values back means the bytes used are exactly what the registry round
            ' trip reproduces; if the write failed, the error handler or the check below returns
            ' "".
            Key = Me.GetKey(AESKeyMode.Key)
            Vector = Me.GetKey(AESKeyMode.Vector)
        End If

        If Key = "" Or Vector = "" Then Return ""

        Select Case ConvMode
            Case CPCM.ENCODE
                Dim Base As Byte() = Encoding.UTF8.GetBytes(Password)
                AESObject.Key = Me.HexToByte(Key)
                AESObject.IV = Me.HexToByte(Vector)
                Using MemoryStream As New IO.MemoryStream()
                    Using CryptoStream As New Security.Cryptography.CryptoStream( _
                                        MemoryStream, AESObject.CreateEncryptor(), _
                                        Security.Cryptography.CryptoStreamMode.Write)
                        CryptoStream.Write(Base, 0, Base.Length)
                        ' FlushFinalBlock writes the last padded block before the MemoryStream is
                        ' read. For example, "abc" (3 bytes) pads to one 16-byte block, which
                        ' becomes 24 Base64 characters.
                        CryptoStream.FlushFinalBlock()
                        Return Convert.ToBase64String(MemoryStream.ToArray())
                    End Using
                End Using

            Case CPCM.DECODE
                AESObject.Key = Me.HexToByte(Key)
                AESObject.IV = Me.HexToByte(Vector)
                ' Decoding expects the Base64 produced by the ENCODE branch under the same stored
                ' key and IV; a different key or damaged data makes the padding check throw, and
                ' control lands at L0.
                Dim Base As Byte() = Convert.FromBase64String(Password)
                Using MemoryStream As New IO.MemoryStream(Base)
                    Using Decryptor As ICryptoTransform = AESObject.CreateDecryptor
                        Using CryptoStream As New Security.Cryptography.CryptoStream( _
                                            MemoryStream, Decryptor, _
                                            Security.Cryptography.CryptoStreamMode.Read)
                            Using StreamReader As New IO.StreamReader(CryptoStream, Encoding.UTF8)
                                Dim EncodedString As String = StreamReader.ReadToEnd
                                Return EncodedString
                            End Using
                        End Using
                    End Using
                End Using

            Case Else
                Return ""
        End Select

' Reached only through the error handler, since every Select branch returns before this point.
L0:
        Return ""

    End Function

    'GetKey
    '暗号鍵を取得する（内部関数）
    '
    '   @param[in]     Mode     AESKeyMode.Key:鍵 AESKeyMode.Vector:ベクトル
    '   @return        取得したキー文字列。取得できなければ""
    Private Function GetKey(ByVal Mode As AESKeyMode) As String
        Dim StringBase As String() = Nothing
        Dim NewStringBase As String() = Nothing
        Dim i As Integer = 0
        Dim NewStringBaseCount As Integer = 0

        Dim KeyBase As String = ""
        Dim KeyName As String = ""

        ' Both values live under the Uninstall entry named after the application title, so they
        ' are per machine and shared by every user of the application.
        KeyBase = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & My.Application.Info.Title

        Select Case Mode
            Case AESKeyMode.Key
                KeyName = CStr(My.Computer.Registry.GetValue(KeyBase, "Regk", ""))
            Case AESKeyMode.Vector
                KeyName = CStr(My.Computer.Registry.GetValue(KeyBase, "Regv", ""))
            Case Else
                Return ""

        End Select

        ' No stored value gives "", which ConvPassword treats as the signal to generate a new
        ' pair.
        If KeyName = "" Then Return ""
        StringBase = Split(KeyName, " ")

        ReDim NewStringBase(StringBase.Length - 1)

        ' The stored text is space-separated hex pairs in SaveKey's shuffled order. Each pass
        ' sends the item at an even index to the front and the item after it to the back. For "0A
        ' 3D 1B 2C", i=0 puts 0A at 0 and 3D at 3, and i=2 puts 1B at 1 and 2C at 2, giving
        ' "0A-1B-2C-3D".
        For i = 0 To StringBase.Length - 1 Step 2
            NewStringBase(NewStringBaseCount) = StringBase(i)
            NewStringBase(StringBase.Length - (NewStringBaseCount + 1)) = StringBase(i + 1)
            NewStringBaseCount += 1
        Next

        KeyName = Join(NewStringBase, "-")

        Return KeyName
    End Function

    'SaveKey
    '暗号鍵を保存する（内部関数）
    '
    '   @param[in]     AKey     保存するキー文字列
    '   @param[in]     Mode     AESKeyMode.Key:鍵 AESKeyMode.Vector:ベクトル
    Private Sub SaveKey(ByVal AKey As String, ByVal Mode As AESKeyMode)
        Dim StringBase As String() = Nothing
        Dim NewStringBase As String() = Nothing
        Dim i As Integer = 0
        Dim NewStringBaseCount As Integer = 0
        Dim Key As String = ""
        Dim KeyName As String = ""

        StringBase = Split(AKey, "-")

        ReDim NewStringBase(StringBase.Length - 1)

        ' Walks the first half of the bytes, writing each one followed by its mirror from the
        ' back. "0A-1B-2C-3D" becomes "0A 3D 1B 2C", which GetKey's loop turns back into the
        ' original order.
        For i = 0 To (StringBase.Length / 2) - 1
            NewStringBase(NewStringBaseCount) = StringBase(i)
            NewStringBase(NewStringBaseCount + 1) = StringBase(StringBase.Length - (i + 1))

            NewStringBaseCount += 2
        Next

        Key = Join(NewStringBase, " ")

        ' SetValue creates the key when it is absent and throws when writing to HKEY_LOCAL_MACHINE
        ' is denied; ConvPassword's handler turns that exception into "".
        KeyName = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & My.Application.Info.Title
        Select Case Mode
            Case AESKeyMode.Key
                My.Computer.Registry.SetValue(KeyName, "Regk", Key)
            Case AESKeyMode.Vector
                My.Computer.Registry.SetValue(KeyName, "Regv", Key)
        End Select
    End Sub

    'HexToByte
    'BASEコンバート関数
    '
    '   @param[in]     HexString     変換対象の文字列
    '   @return        変換後の値
    Private Function HexToByte(ByVal HexString As String) As Byte()
        Dim WorkString As String() = Nothing
        Dim Base As Byte() = Nothing
        Dim i As Integer = 0

        ' Expects BitConverter-style text such as "0A-FF"; each piece is parsed as base 16, giving
        ' {&H0A, &HFF}. A piece that is not hex throws FormatException.
        WorkString = Split(HexString, "-")
        ReDim Base(UBound(WorkString))

        For i = 0 To UBound(WorkString)
            Base(i) = Convert.ToByte(WorkString(i), 16)
        Next
        Return Base
    End Function

    'Call Lib ver 3.0.0 ShellEx2
    '補助プロセス実行関数ver2
    '
    '   @param[in]             Filename             ファイル名
    '   @param[in]             CLine                コマンドライン
    '   @param[in]             WindowStyle          SHEX値指定
    '   @return                                     起動したプロセス。失敗時または終了済みの場合はNothing

    Public Function ShellEx2(ByVal Filename As String, ByVal CLine As String, _
    ByVal WindowStyle As SHEX) As System.Diagnostics.Process
        Dim Proc As New System.Diagnostics.Process
        Dim StartInfo As System.Diagnostics.ProcessStartInfo = Proc.StartInfo
        StartInfo.FileName = Filename
        StartInfo.Arguments = CLine
        StartInfo.CreateNoWindow = False
        ' With ErrorDialog True, the system shows its own message when the file cannot be started.
        StartInfo.ErrorDialog = True
        StartInfo.WindowStyle = WindowStyle

        ' Only the local variable is cleared; Proc.StartInfo still holds every setting made above,
        ' and that is what gets started.
        StartInfo = Nothing

        On Error GoTo L0

        ' If Process.Start returns Nothing, for example when the shell hands the file to an
        ' existing process, reading HasExited below raises an error and the handler again returns
        ' Nothing.
        Proc = System.Diagnostics.Process.Start(Proc.StartInfo)


        ' A process that has already finished by this point is reported as Nothing, the same as a
        ' failed start.
        If Not Proc.HasExited Then
            Return Proc
        End If

L0:
        Return Nothing

    End Function

    'Call Lib BytesToString ver2.0.0
    'バイト配列を文字列にエンコードする
    '   @param[in]　BaseBuf　　　　       バイナリデータ
    '   @param[in]  Code                  エンコード変数
    '   @return                           変換した文字列
    Public Function BytesToString(ByVal BaseBuf As Byte(), ByVal Code As STRINGENCODETYPE) As String
        ' Code is converted to its Integer code page; a code page that is not available raises an
        ' exception to the caller, since there is no handler here.
        Dim ToStr As String = Encoding.GetEncoding(Code).GetString(BaseBuf)
        Return ToStr
    End Function

    'Call Lib StringToByte ver2.0.0
    '文字列をバイト配列に変換する
    '   @param[in]  BaseString            変換する文字列
    '   @param[in]  Code                  エンコード変数
    '   @return                           変換結果のバイト配列
    Public Function StringToBytes(ByVal BaseString As String, ByVal Code As STRINGENCODETYPE) As Byte()
        Dim ToStr As Byte() = Encoding.GetEncoding(Code).GetBytes(BaseString)
        Return ToStr
    End Function

    'Call Lib SetWindowTitle ver1.0.0
    'ウインドウタイトルを変更する
    '
    '   @param[in]　    AHwnd                       タイトルを変更するウインドウのウインドウハンドル
    '   @param[in]      NewTitle                   新しいタイトル
    '   @return         機能が正常に完了すればTrue、そうでなければFalse
    Public Function SetWindowTitle(ByVal AHwnd As Integer, ByVal NewTitle As String) As Boolean
        Dim RetInt As Integer = 0

        ' SetWindowTextA returns nonzero on success and 0 on failure, for example for an invalid
        ' handle.
        RetInt = SetWindowText(AHwnd, NewTitle)

        If RetInt = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    'Call Lib IsOpenWindow Ver2.0.0
    'アプリケーションが起動しているかチェックする
    '
    '   @param[in]     Appmodule                    チェックするアプリケーションのアプリケーション名
    '   @param[in]     AppTitle                     チェックするアプリケーションのタイトルバー
    '   @param[in]     AppClass                     チェックするアプリケーションのウインドウクラス名
    '   @return        起動しているならウインドウハンドル。取得できなければ0
    Public Function IsOpenWindow(ByVal AppModuleName As String, ByVal AppTitle As String, ByVal AppClassName As String) As Integer
        Dim Process() As Process = Nothing
        Dim SearchProcess As Process = Nothing
        Dim SearchTarget As String = ""
        Dim SearchFlg As Integer = 0
        Dim Ret As String = ""
        Dim TryCount As Integer = 2
        Dim ClassNameLen As Integer = 0
        Dim Count As Integer = 0

        ' Only one criterion is used, chosen in the order module name, title, class name. When all
        ' three are empty, SearchFlg stays 0, nothing matches, and the result is 0.
        If AppModuleName <> "" Then
            SearchTarget = AppModuleName
            SearchFlg = 1
        ElseIf AppTitle <> "" Then
            SearchTarget = AppTitle
            SearchFlg = 2
        ElseIf AppClassName <> "" Then
            SearchTarget = AppClassName
            SearchFlg = 3
        End If

        Count = 0

        ' Scans the whole process list TryCount times (twice), pumping messages and sleeping 10 ms
        ' between passes, so a window that is just being created gets a second chance.
        Do
            Process = System.Diagnostics.Process.GetProcesses()

            For Each SearchProcess In Process
                Select Case SearchFlg
                    Case 1
                        ' A process whose main module cannot be read (a system or protected one)
                        ' is passed over.
                        Try
                            If LCase(SearchProcess.MainModule.ModuleName) = LCase(SearchTarget) Then
                                ' MainWindowHandle is 0 for a process without a main window, so
                                ' such a match returns the same value as no match.
                                Return CInt(SearchProcess.MainWindowHandle)
                            End If
                        Catch ex As System.ComponentModel.Win32Exception
                        End Try
                    Case 2
                        ' The whole title is compared case-insensitively; a partial title does not
                        ' match.
                        If LCase(SearchProcess.MainWindowTitle) = LCase(SearchTarget) Then
                            Return CInt(SearchProcess.MainWindowHandle)
                        End If
                    Case 3
                        ' GetClassName fills this 256-space buffer and returns the length it
                        ' copied, and Mid keeps only that part. A process with no window gives
                        ' length 0 and an empty name.
                        Ret = Space(256)
                        ClassNameLen = GetClassName(CInt(SearchProcess.MainWindowHandle), Ret, Len(Ret))
                        Ret = Mid(Ret, 1, ClassNameLen)
                        If LCase(Ret) = LCase(SearchTarget) Then
                            Return CInt(SearchProcess.MainWindowHandle)
                        End If
                End Select
            Next

            Count += 1
            If Count = TryCount Then Exit Do
            Application.DoEvents()
            Sleep(10)

        Loop

        Return 0

    End Function

    'Call Lib LenB Ver2.0.0
    'LenB関数の代用関数（Windows2000以降用）
    '
    '   @param[in]　　                TargetString          .NETの範囲内で扱える文字列（空文字列は不可）
    '   @return                       バイト数
    Public Function LenB(ByVal TargetString As String) As Integer
        ' Counts bytes in code page 932 (Shift-JIS), where ASCII characters take 1 byte and
        ' full-width Japanese characters take 2, so "aあ" gives 3.
        Return Encoding.GetEncoding(932).GetByteCount(TargetString)
    End Function

    'Call Lib IsX64 ver2.0.0
    'OSがx64ならTrueを返す
    '
    '   @return                       SysWOW64が存在する場合True
    Public Function IsX64() As Boolean
        On Error Resume Next

        ' The Windows folder is taken as the parent of the System folder: "C:\Windows\System32"
        ' gives "C:\Windows", and then "C:\Windows\SysWOW64" is tested.
        Dim WindowsFolder As String = Me.GetWindowsFolder
        Dim Targ64 As String = WindowsFolder & "\SysWOW64"
        ' SysWOW64 exists only on 64-bit Windows, so the answer does not depend on whether this
        ' process itself runs as 32-bit or 64-bit.
        If Me.CheckFolder(Targ64) Then
            Return True
        Else
            Return False
        End If

    End Function

    'Call Lib GetWindowsFolder ver2.0.0
    'Windowsのトップディレクトリ名を返す
    '
    '   @return                      成功時＝Windowsトップディレクトリ名  失敗時＝""
    Public Function GetWindowsFolder() As String

        On Error Resume Next

        Dim SystemDir As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
        Return System.IO.Path.GetDirectoryName(SystemDir)
    End Function

    'ConvertMaskKey
    'マスキー変換する
    '
    '   @param[in]     KeyEvent     キーイベント変数
    '   @return        0=なし 1=Shift 2=Ctrl 3=Shift+Ctrl 4=Alt 5=Alt+Shift 6=Alt+Ctrl 7=Alt+Shift+Ctrl
    Public Function ConvertMaskKey(ByVal KeyEvent As KeyEventArgs) As Integer
        Dim RetCode As Integer = 0

        ' Shift, Ctrl and Alt are the bits 1, 2 and 4, so each combination sums to a distinct
        ' value; for example, Ctrl+Alt is 2 + 4 = 6.
        If KeyEvent.Shift = True Then
            RetCode += 1
        End If

        If KeyEvent.Control = True Then
            RetCode += 2
        End If

        If KeyEvent.Alt = True Then RetCode += 4

        Return RetCode
    End Function

    'Call Lib GetFormBorderSize ver2.0.0
    'フォームと3D境界線とボーダーの値を取得する
    '   @param[in]     Mode             GFBSM値指定（縦または横）
    '   @return                         縦、または横方向の境界線例にWindows.Forms.SystemInformation.Border3DSize.HeightとWindows.Forms.SystemInformation.BorderSize.Heightの和を返す

    Public Function GetFormBorderSize(ByVal Mode As GFBSM) As Integer
        ' A Mode outside the two cases leaves 0. As an example, a Border3DSize height of 2 and a
        ' BorderSize height of 1 give 3.
        Dim BorderSize As Integer = 0
        Select Case Mode
            Case GFBSM.HEIGHT
                BorderSize = SystemInformation.Border3DSize.Height
                BorderSize += SystemInformation.BorderSize.Height
            Case GFBSM.WIDTH
                BorderSize = SystemInformation.Border3DSize.Width
                BorderSize += SystemInformation.BorderSize.Width
        End Select

        Return BorderSize

    End Function

    'Call Lib GetFormTitleHeight ver2.0.0
    'フォームのタイトルの高さを返す
    '   @return                         フォームのタイトルの高さ
    Public Function GetFormTitleHeight() As Integer
        Return SystemInformation.CaptionHeight
    End Function

    'Call Lib URLEncode ver2.0.0
    'URLエンコード
    '
    '   @param[in]     BaseString           URLエンコードする文字列
    '   @return        エンコードされた文字列
    Public Function URLEncode(ByVal BaseString As String, ByVal Charset As Int16) As String
        Dim RetString As String = ""
        Dim Charset2 As Integer = 0

        If BaseString = "" Then Return ""

        ' Charset 1 is Shift-JIS (932), 2 is EUC-JP (51932) and 3 is UTF-8 (65001); any other
        ' number falls back to Shift-JIS.
        Select Case Charset
            Case 1
                Charset2 = 932
            Case 2
                Charset2 = 51932
            Case 3
                Charset2 = 65001
            Case Else
                Charset2 = 932
        End Select

        ' HttpUtility.UrlEncode turns spaces into "+" and writes lowercase hex, so "あ" under
        ' Charset 3 becomes "%e3%81%82".
        RetString = System.Web.HttpUtility.UrlEncode(BaseString, Encoding.GetEncoding(Charset2))

        Return RetString
    End Function

    'GetIcon
    'ファイルからアイコン画像を取得する
    '
    '   @param[in]		FilePath            アイコンを取得するファイルパス
    '   @param[in]      Param               取得するアイコンの形を指定
    Public Function GetIcon(ByVal FilePath As String, ByVal Param As SHGFI) As Icon
        On Error Resume Next
        Dim soRetVal As IntPtr
        Dim udtFileInfo As SHFILEINFO

        ' cbFileInfo, taken from Marshal.SizeOf, tells the shell how much of the structure it may
        ' fill.
        soRetVal = SHGetFileInfo(FilePath, 0, udtFileInfo, _
                                 Marshal.SizeOf(udtFileInfo), Param)

        If Not soRetVal.Equals(IntPtr.Zero) Then
            ' Icon.FromHandle wraps the handle without owning it, so disposing the returned Icon
            ' does not destroy the hIcon that the shell created.
            Return Icon.FromHandle(udtFileInfo.hIcon)
        End If
        Return Nothing
    End Function

    'Call Lib Base64Encode ver2.0.0
    'Base64でエンコードする
    '
    '   @param[in]     BaseByte             エンコードする値
    '   @return        エンコードされた文字列（文字列にする処理は文字コードを指定することを念頭に置き省略）
    Public Function Base64Encode(ByVal BaseByte As Byte()) As String
        Return System.Convert.ToBase64String(BaseByte)
    End Function

    'Call Lib Base64Decode ver2.0.0
    'Base64からデコードする
    '
    '   @param[in]     Base64String         デコードする文字列
    '   @return        デコードされたバイト配列
    Public Function Base64Decode(ByVal Base64String As String) As Byte()
        ' Invalid Base64 raises FormatException to the caller.
        Return System.Convert.FromBase64String(Base64String)
    End Function

    'Call Lib ShellEx ver2.2.0
    '補助プロセス実行関数
    '
    '   @param[in]             Filename             ファイル名
    '   @param[in]             CLine                コマンドライン
    '   @param[in]             WindowStyle          SHEX値指定
    '   @param[in]             WaitFlg              終了まで待つならTrue
    '   @param[in]             WaitTime             待ち時間指定（単位はミリ秒)。0の場合は終了まで待つ
    '   @return                                     起動したプロセスID 起動できなかった場合は0
    Public Function ShellEx(ByVal Filename As String, ByVal CLine As String, ByVal WindowStyle As SHEX, Optional ByVal WaitFlg As Boolean = False, Optional ByVal WaitTime As Integer = 0) As Integer
        Dim Proc As New System.Diagnostics.Process
        Dim StartInfo As System.Diagnostics.ProcessStartInfo = Proc.StartInfo
        ' Process.Start takes the path as it is ("\" is no separator here), so it gets "/".
        StartInfo.FileName = Replace(Filename, "\", "/")
        StartInfo.Arguments = CLine
        StartInfo.CreateNoWindow = True
        StartInfo.ErrorDialog = False
        StartInfo.WindowStyle = WindowStyle

        StartInfo = Nothing

        ' There is no error handler here, so a file that cannot be started raises an exception to
        ' the caller instead of returning 0.
        Proc = System.Diagnostics.Process.Start(Proc.StartInfo)


        ' Nothing comes back when no new process was started, for example when a document opens in
        ' a program that is already running; that case returns 0.
        If Proc Is Nothing Then
            Return 0
        End If


        If WaitFlg = True Then
            ' WaitTime 0 waits with no limit. Any other value waits at most that many
            ' milliseconds, and the Id is returned whether or not the process has exited.
            If WaitTime = 0 Then
                Proc.WaitForExit()
            Else
                Proc.WaitForExit(WaitTime)
            End If
        End If

        Return Proc.Id

    End Function

    'Call Lib GetMyFileInfo ver2.0.0
    'This.Applicationの情報を取得する
    '
    '   @param[in]		InfoIndex           取得するデータのGMF値
    Public Function GetMyFileInfo(ByVal InfoIndex As GMFI) As String
        On Error Resume Next
        ' Reads the version resource of the assembly that contains this class, which is the
        ' library file rather than the main program when clsSystem is built into a DLL.
        Dim Myfile As FileVersionInfo = FileVersionInfo.GetVersionInfo( _
                       System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' Normalizing to "\" lets the gmfiPath case cut at the last backslash.
        Dim MyFileName As String = Replace(Myfile.FileName, "/", "\")

        Dim Pos As Integer
        Dim ParentPath As String


        Select Case InfoIndex
            Case GMFI.gmfiVerMajor
                ' The numeric parts convert implicitly to the String return type, so 2 becomes
                ' "2".
                Return Myfile.FileMajorPart
            Case GMFI.gmfiVerMinor
                Return Myfile.FileMinorPart
            Case GMFI.gmfiVerBuild
                Return Myfile.FileBuildPart
            Case GMFI.gmfiFileDescription
                Return Myfile.FileDescription
            Case GMFI.gmfiLegalCopyright
                Return Myfile.LegalCopyright
            Case GMFI.gmfiFileName
                Return MyFileName
            Case GMFI.gmfiPath
                ParentPath = MyFileName
                ' Keeps the text before the last "\", so "C:\App\Tool.exe" gives "C:\App".
                Pos = InStrRev(ParentPath, "\")
                ParentPath = Left(ParentPath, Pos - 1)
                Return ParentPath
            Case GMFI.gmfiFullVersion
                ' Major is followed by a dot, while minor and build are joined directly: version
                ' 1.2.3 gives "1.23" here and "123" for gmfiFullVersion2.
                Return Myfile.FileMajorPart & "." & Myfile.FileMinorPart & Myfile.FileBuildPart
            Case GMFI.gmfiFullVersion2
                Return Myfile.FileMajorPart & Myfile.FileMinorPart & Myfile.FileBuildPart
            Case Else
                ' Any other index returns the text "-1".
                Return -1
        End Select

    End Function

    'Call Lib GetSpecialFolder ver2.0.0
    '特殊なフォルダ名の位置を返す
    '
    '   @param[in]                FolderType         返すフォルダ名
    '   @param[in]                CutEndFlg          パス終端に￥記号があるかないか
    '   @return                                      成功時=パス　失敗時=""
    Public Function GetSpecialFolder(ByVal FolderType As GSF, Optional ByVal CutEndFlg As Boolean = True) As String
        On Error Resume Next
        ' FolderType is converted implicitly to Environment.SpecialFolder.
        Dim BasePath As String = System.Environment.GetFolderPath(FolderType)
        ' Mono gives "" for these two: Startup is the folder where the shell object makes the startup
        ' shortcuts, and the System folder is %SystemRoot%\System32, as Windows names it.
        If "" = BasePath And GSF.Startup = FolderType Then BasePath = CreateObject("WScript.Shell").SpecialFolders.Item("Startup")
        If "" = BasePath And GSF.SystemFolder = FolderType Then BasePath = Environment.GetEnvironmentVariable("SystemRoot") & "\System32"

        ' CutEndFlg True removes one trailing "\", and False ensures exactly one. "C:\Data" with
        ' False becomes "C:\Data\", and a root such as "C:\" with True becomes "C:".
        If CutEndFlg = True Then
            If "\" = Mid(BasePath, BasePath.Length, 1) Then BasePath = Mid(BasePath, 1, BasePath.Length - 1)
        Else
            If "\" <> Mid(BasePath, BasePath.Length, 1) Then BasePath = BasePath & "\"
        End If

        Return BasePath
    End Function

    'Call Lib GetTempPath ver2.0.0
    'Tempフォルダの場所を返す
    '
    '   @param[in]                CutEndFlg          パス終端に￥記号があるかないか
    '   @return                                      成功時=パス　失敗時=""
    Public Function GetTempPath(Optional ByVal CutEndFlg As Boolean = True) As String
        On Error Resume Next
        Dim RetPath As String = ""

        ' Path.GetTempPath normally ends with a separator, as in "C:\Temp\", which the default
        ' CutEndFlg trims to "C:\Temp". Any "/" is changed to "\" first so that the trailing check
        ' sees it.
        RetPath = Replace(System.IO.Path.GetTempPath(), "/", "\")

        If RetPath = "" Then Return ""

        If CutEndFlg = True Then
            If "\" = Mid(RetPath, RetPath.Length, 1) Then RetPath = Mid(RetPath, 1, RetPath.Length - 1)
        Else
            If "\" <> Mid(RetPath, RetPath.Length, 1) Then RetPath = RetPath & "\"
        End If

        Return RetPath
    End Function
#End Region

#Region "内部関数"
    'Call Lib CheckFolder ver2.0.0
    'フォルダが存在するかをチェックする
    '
    '   @param[in]             Folder             フォルダのパス
    '   @return                                   あればTrue　なければFalse
    Private Function CheckFolder(ByVal Folder As String) As Boolean
        On Error Resume Next

        ' DirectoryExists gives False for a missing, empty or invalid path instead of throwing.
        If My.Computer.FileSystem.DirectoryExists(Folder) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
End Class
