Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.Cryptography
Imports System.Web.HttpUtility
Imports System.IO
Partial Module MainCode

    'ウィンドウのタイトルを返す
    Public Function GetWindowTitle(ByVal WindowHandle As Integer) As String
        Dim sWindowText As String = ""
        Dim lRetVal As Integer = 0

        ' Pre-filled with Chr(0), so the first Chr(0) left after the call marks where the window
        ' text ends. The size passed is the full buffer, 256.
        sWindowText = New String(Chr(0), 256)
        lRetVal = GetWindowText(WindowHandle, sWindowText, Len(sWindowText))
        ' InStr gives 0 when no Chr(0) is found. With Option Strict Off, any nonzero position
        ' counts as True. For example, text "Setup" puts Chr(0) at 6, and Left keeps 5 characters.
        lRetVal = InStr(1, sWindowText, Chr(0))
        If lRetVal Then
            GetWindowTitle = Left(sWindowText, lRetVal - 1)
        Else
            GetWindowTitle = ""
        End If
    End Function

    Public Structure FileInfo
        Public Filename As String
        Public InstallPath As String
        Public RegFlg As Integer
        Public CopyFlg As Integer
    End Structure

    Public Structure MenuItemInfo
        Public Title As String
        Public AppPath As String
        Public CLine As String
        Public IconInfo As String
        Public EnabledFlg As Boolean
    End Structure

    Public Structure RegInfo
        Public RegTitle As String
        Public RegHKey As String
        Public RegSection As String
        Public RegKey As String
        Public RegValue As String
        Public RegType As String
    End Structure

    Public Structure RemoveRegInfo
        Public RegHKey As String
        Public RegSection As String
        Public RegKey As String
    End Structure

    Public Structure SetupIni
        Public Version As Integer
        Public AppTitle As String
        Public AppKey As String
        Public DefaultPath As String
        Public InstallPath As String
        Public SetupFilename As String
        Public AddinFlg As Boolean
        Public StartupInfo As String
        Public PublisherName As String
        Public ShortcutInfo As String
        Public MenuOpt As Integer
        Public StartupOpt As Integer
        Public ShortcutIconOpt As Integer
        ''' <summary>
        ''' Array fields stay Nothing until they are assigned.
        ''' </summary>
        Public Files() As MainCode.FileInfo
        Public Regs() As MainCode.RegInfo
        Public RemoveRegs() As MainCode.RemoveRegInfo
        Public MenuPath As String
        Public MenuItem() As MainCode.MenuItemInfo
        Public VB6InstallFlg As Boolean
        Public VB6InstallPath As String
        Public VB6UninstallCmd As String
        Public VB6UninstallKey As String
        Public Msg As String
    End Structure

    ''' <summary>
    ''' Appends one line, ending in CRLF, to the install log in Shift-JIS.
    ''' </summary>
    Public Sub InfoLog(ByVal LogLine As String)
        pclsFS.TextFileWrite(pstrSetupLogFilename, LogLine & vbCrLf, True, FSCls.FILEENCODETYPE.SHIFTJIS)
    End Sub

    ''' <summary>
    ''' Removes the uninstall entry HKLM\...\Uninstall\AppKey. While AppKey is unknown (no log to read it
    ''' from), the entry is the one whose UninstallString names the log, "\" and "/" taken alike.
    ''' </summary>
    Public Sub DeleteUninstallReg()
        Dim strKeys() As String = {}
        Dim strReg As String = ""
        pclsREG.HKEY = REGCls.REGTOPKEY.HKEY_LOCAL_MACHINE
        If psttSetup.AppKey = "" Then
            pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
            pclsREG.GetSubkeys(strKeys)
            For Each strKey As String In strKeys
                pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strKey
                pclsREG.GetValue(REGKEY_UNINSTALLSTRING, "", strReg)
                If 0 <> InStr(1, Replace(strReg, "/", "\"), """" & Replace(pstrSetupLogFilename, "/", "\") & """") Then psttSetup.AppKey = strKey
            Next
            If psttSetup.AppKey = "" Then Exit Sub
        End If
        pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        pclsREG.DeleteSubKey(psttSetup.AppKey)
    End Sub

    ''' <summary>
    ''' Mode 0 = install, 1 = uninstall. While a window titled AppTitle is open the user is asked
    ''' to close it; False when the user gives up and it stays open.
    ''' </summary>
    Public Function CheckRunApp(ByVal Mode As Integer, ByVal AppTitle As String, ByVal SetupFilename As String) As Boolean
        Dim strMsg As String
        Do While FindWindow(vbNullString, AppTitle) <> 0
            strMsg = "　" & AppTitle & "が起動しています。" & vbNewLine
            strMsg = strMsg & "　" & AppTitle & "を終了してから［再試行］を押してください。" & vbNewLine
            strMsg = strMsg & "　［キャンセル］を押すと" & IIf(Mode = 0, "インストール", "アンインストール") & "を中止します。"
            If MsgBox(strMsg, MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "インストールプログラム") = MsgBoxResult.Cancel Then
                Return False
            End If
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The /swcode repair, also run at the end of every install: clears AppTitle's stale SW data.
    ''' </summary>
    Public Sub SetSWCode(ByVal AppTitle As String)
        ClearSWData(AppTitle)
    End Sub

    ''' <summary>
    ''' Fields of a REMOVEREG log line: 1 the hive name, 2 the section, 3 the value name. Without
    ''' a value name (or with "") the whole section key goes.
    ''' </summary>
    Public Sub RemoveReg(ByVal Fields() As String)
        Dim intPos As Integer = InStrRev(Fields(2), "\")
        pclsREG.HKEY = [Enum].Parse(GetType(REGCls.REGTOPKEY), Fields(1), True)
        If UBound(Fields) >= 3 AndAlso Fields(3) <> "" Then
            pclsREG.SubKey = Fields(2)
            pclsREG.DeleteKey(Fields(3))
        Else
            pclsREG.SubKey = Left(Fields(2), Math.Max(intPos - 1, 0))
            pclsREG.DeleteSubKey(Mid(Fields(2), intPos + 1))
        End If
    End Sub

    ''' <summary>
    ''' Puts the 32-bit registration tool (ASMREG32NAME) at ToolPath: a copy of this program,
    ''' which handles /asmreg and /unasmreg itself.
    ''' </summary>
    Public Sub MakeRegTool(ByVal ToolPath As String)
        System.IO.File.Copy(System.Reflection.Assembly.GetExecutingAssembly().Location, ToolPath, True)
    End Sub

    ''' <summary>
    ''' Copies this program from SourceFolder to DestFolder; gives the names copied. Here the exe runs
    ''' with files beside it that Windows would give it (its .config, the stand-ins lib*.so and
    ''' WScriptShell.dll, System.*.dll that read its resources), so a copy of the exe takes them along.
    ''' </summary>
    Public Function CopyMyFiles(ByVal SourceFolder As String, ByVal DestFolder As String) As List(Of String)
        CopyMyFiles = New List(Of String)
        For Each strName As String In System.IO.Directory.GetFiles(SourceFolder)
            strName = pclsFS.GetFileInfo(strName, FSCls.GFIII.Name)
            If (strName Like pstrMyFilename & "*" Or strName Like "lib*.so" Or strName Like "System.*.dll" Or strName = "WScriptShell.dll") AndAlso pclsFS.CopyFile(strName, SourceFolder, DestFolder, True) Then CopyMyFiles.Add(strName)
        Next
    End Function
End Module
