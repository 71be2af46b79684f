Imports System.Runtime.InteropServices

''' <summary>
''' The command-line jobs of the setup program, each run as a user runs it, on a setup INI with three files
''' (lib.txt is in the install folder already, with CopyFlg 0), the add-in valtebex.dll (RegFlg 1: registered for
''' COM), a [Regs] value and three shortcuts.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' These let AddinModeClosesTheEditorFirst make a window of the editor's class and then see
    ''' whether the setup program closed it; IsWindow returns 0 once the handle no longer names a
    ''' window.
    ''' </summary>
    Private Declare Unicode Function CreateWindowEx Lib "user32" Alias "CreateWindowExW" (ByVal ExStyle As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal ClassName As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal Title As String, ByVal Style As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Parent As Integer, ByVal Menu As Integer, ByVal Instance As Integer, ByVal Param As Integer) As Integer
    Private Declare Function IsWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' The uninstall program's window title.
    ''' UninstallStringCopiesTheExeToTempAndUninstallsFromThere has already seen its started process
    ''' exit, so it can only find the Temp copy's work by waiting for this window to appear and then
    ''' to go.
    ''' </summary>
    Private Const Remover As String = "サンプル アンインストール"
    ''' <summary>
    ''' Each entry is file name, destination folder and two flags. valtebex.dll differs from the
    ''' others only in its third field, 1. Every entry ends in CRLF because Ini puts "[Regs]"
    ''' straight after the files text.
    ''' </summary>
    Private Const InstallFiles As String = "File1=readme.txt,$(APPPATH),0,0" & vbCrLf & "File2=tool.txt,$(APPPATH),0,0" & vbCrLf & "File3=lib.txt,$(APPPATH),0,0" & vbCrLf & "File4=valtebex.dll,$(APPPATH),1,0" & vbCrLf
    ''' <summary>
    ''' xUnit makes a new JobTests for each test, so each Fact gets its own SetupRun root and
    ''' Dispose releases it.
    ''' </summary>
    Private ReadOnly run As New SetupRun
    Private ReadOnly Inst As String = Path.Combine(run.Root, "inst")
    Private ReadOnly LogFile As String = Path.Combine(Inst, "torteza.log")
    Private ReadOnly Links As String() = {"StartMenu/Programs/Startup/SampleStart.lnk", "AllUsers/StartMenu/Programs/SampleMenu/Sample Tool.lnk", "AllUsers/Desktop/SampleDesk.lnk"}

    Public Sub New()
        run.Write("readme.txt", "readme")
        run.Write("tool.txt", "tool")
        run.Write("lib.txt", "lib")
        Directory.CreateDirectory(Inst)
        ' A lib.txt already in the install folder makes the install ask about overwriting it.
        ' Install answers with backup, so "old" lives on as lib.org and the uninstall puts it
        ' back.
        File.WriteAllText(Path.Combine(Inst, "lib.txt"), "old")
        For i As Integer = 0 To Links.Length - 1
            Links(i) = Path.Combine(run.Home, ".local/share", Links(i))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        run.Dispose()
    End Sub

    ''' <summary>
    ''' Only AddinModeClosesTheEditorFirst passes "1" for addin. Startup, ShortcutIcon and MenuItem1
    ''' each take name, target, arguments and icon. FailedInstallStepShowsAnErrorAndRollsBack
    ''' depends on ShortcutIcon coming directly before "[Files]". RemoveReg1 names the key that
    ''' AssertUninstalled expects gone.
    ''' </summary>
    Private Function Ini(ByVal files As String, Optional ByVal addin As String = "0") As String
        Return "[Info]" & vbCrLf & "Ver=1" & vbCrLf & "[Setup]" & vbCrLf & "Title=サンプル" & vbCrLf & "SetupFilename=tool.txt" & vbCrLf &
            "DefaultFolder=" & Inst & vbCrLf & "HidemaruAddin=" & addin & vbCrLf & "Startup=SampleStart,$(APPPATH)\tool.txt,/s,$(APPPATH)\tool.txt" & vbCrLf &
            "ShortcutIcon=SampleDesk,$(APPPATH)\tool.txt,,$(APPPATH)\tool.txt" & vbCrLf & "[Files]" & vbCrLf & files &
            "[Regs]" & vbCrLf & "Reg1=,HKEY_CURRENT_USER,Software\SampleTool,Mode,abc,REG_SZ" & vbCrLf & "RemoveReg1=HKEY_CURRENT_USER,Software\SampleTool" & vbCrLf &
            "[Menu]" & vbCrLf & "MenuPath=SampleMenu" & vbCrLf & "MenuItem1=Sample Tool,$(APPPATH)\tool.txt,,$(APPPATH)\tool.txt" & vbCrLf
    End Function

    ''' <summary>Installs as a user does: desktop icon checked, start, "backup" for lib.txt, OK on the completion message.</summary>
    Private Sub Install()
        run.Write("setup.ini", Ini(InstallFiles))
        ' Each Click and Answer waits for its control or message box, so the order here must
        ' follow the order in which the setup program shows them. The backup question appears only
        ' because lib.txt was placed in the install folder beforehand.
        Using p = run.Start("/install setup.ini")
            Assert.True(run.Click("デスクトップにショートカットアイコンを作成する(&I)"), "no install panel")
            Assert.True(run.Click("インストール開始(&S)"))
            Assert.True(run.Click("バックアップ(&B)"), "no question for lib.txt")
            Assert.True(run.Answer("OK"), "no completion message")
            Assert.True(p.WaitForExit(30000))
        End Using
    End Sub

    ''' <summary>Whether valtebex.MainCls is registered for COM: its ProgId names its class id, and the class id its class.</summary>
    Private Sub AssertAddinRegistered(ByVal registered As Boolean)
        ' The Mono registry is kept as folders, each with a values.xml, and the folder names are
        ' in lower case. The class id folder is therefore matched in lower case, while the value
        ' text holds the upper-case form that RegisterAssembly writes.
        Dim classesRoot As String = Path.Combine(run.Root, "registry", "ClassesRoot")
        Dim progId As String = Path.Combine(classesRoot, "valtebex.maincls", "clsid", "values.xml")
        Dim server As String = Path.Combine(classesRoot, "clsid", "{" & valtebex.MainCls.ClassId.ToLowerInvariant() & "}", "inprocserver32", "values.xml")
        Assert.Equal(registered, File.Exists(progId) AndAlso File.ReadAllText(progId).Contains("{" & valtebex.MainCls.ClassId.ToUpperInvariant() & "}"))
        Assert.Equal(registered, File.Exists(server) AndAlso File.ReadAllText(server).Contains(">valtebex.MainCls<"))
    End Sub

    Private Sub AssertUninstalled()
        ' Everything the install wrote is gone: the copied files, lib.org and torteza.log. The
        ' only entry left is lib.txt, holding its pre-install content.
        Assert.Equal({"lib.txt"}, Directory.GetFileSystemEntries(Inst).Select(Function(f) Path.GetFileName(f)))
        Assert.Equal("old", File.ReadAllText(Path.Combine(Inst, "lib.txt")))
        Assert.False(Links.Any(Function(f) File.Exists(f)) OrElse Directory.Exists(Path.GetDirectoryName(Links(1))))
        ' RegistryKeyText gives "" for a key that is not there. True reads LocalMachine and False
        ' reads CurrentUser, as the folders these tests create show.
        Assert.Equal("", run.RegistryKeyText(False, "Software\SampleTool"))
        Assert.Equal("", run.RegistryKeyText(True, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\tool"))
        AssertAddinRegistered(False)
    End Sub

    <Fact>
    Public Sub InstallLeavesFilesLogUninstallEntryAndShortcuts()
        ' A torteza.exe in the System folder that another product's uninstall entry names stays.
        File.WriteAllText(Path.Combine(run.System32, "torteza.exe"), "")
        ' This is a LocalMachine uninstall entry of another product whose UninstallString names
        ' the System folder's torteza.exe. The install must leave that file in place.
        Dim older As String = Path.Combine(run.Root, "registry/LocalMachine/software/microsoft/windows/currentversion/uninstall/older")
        Directory.CreateDirectory(older)
        File.WriteAllText(Path.Combine(older, "values.xml"), "<values><value name=""UninstallString"" type=""string"">" & Path.Combine(run.Root, "windows") & "\System32\torteza.exe /u x.log</value></values>")
        Install()
        Assert.True(File.Exists(Path.Combine(run.System32, "torteza.exe")))
        Assert.Equal("readme", File.ReadAllText(Path.Combine(Inst, "readme.txt")))
        Assert.Equal("lib", File.ReadAllText(Path.Combine(Inst, "lib.txt")))
        Assert.Equal("old", File.ReadAllText(Path.Combine(Inst, "lib.org")))
        ' The log is code page 932 text with CRLF line ends. The backup of lib.txt is logged
        ' before its copy, and APPTITLE is the last line.
        Dim log As String = File.ReadAllText(LogFile, System.Text.Encoding.GetEncoding(932))
        Assert.Contains("BACKUPFILE," & Inst & "\lib.txt,lib.org" & vbCrLf & "COPYFILE," & Inst & "\lib.txt" & vbCrLf, log)
        Assert.EndsWith("APPTITLE,サンプル,tool.txt" & vbCrLf, log)
        Assert.Contains("REGASM," & Inst & "\valtebex.dll" & vbCrLf, log)
        AssertAddinRegistered(True)
        ' The uninstall string quotes the log path, and the registry's XML store keeps each quote
        ' as &quot;.
        Assert.Contains("torteza.exe /u &quot;" & Inst & "\torteza.log&quot;", run.RegistryKeyText(True, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\tool"))
        Assert.Contains(">abc<", run.RegistryKeyText(False, "Software\SampleTool"))
        For Each link As String In Links
            ' Every shortcut's TargetPath has $(APPPATH) replaced by the install folder, in the
            ' Windows form with "\".
            Assert.StartsWith("TargetPath=" & Inst & "\tool.txt" & vbLf, File.ReadAllText(link))
        Next
    End Sub

    ''' <summary>
    ''' Installs lib.txt, slow.dat and readme.txt into Folder and cancels while slow.dat is copied: slow.dat is a pipe,
    ''' its copy waits until the test opens it, so the cancel button is clicked while copying.
    ''' </summary>
    Private Sub CancelInstall(ByVal folder As String)
        Dim existing As Boolean = Directory.Exists(folder)
        run.Write("setup.ini", Ini("File1=lib.txt,$(APPPATH),0,0" & vbCrLf & "File2=slow.dat,$(APPPATH),0,0" & vbCrLf & "File3=readme.txt,$(APPPATH),0,0" & vbCrLf).Replace(Inst, folder))
        Using p = run.Start("/install setup.ini")
            Assert.True(run.Click("インストール開始(&S)"))
            If existing Then
                Assert.True(run.Click("バックアップ(&B)"))
                ' Waiting for the copy confirmation to close keeps the cancel click from landing
                ' on that message box.
                Assert.True(SetupRun.WaitFor(Function() run.Windows("ファイルコピーの確認").Length = 0))
            End If
            Assert.True(run.Click("キャンセル"))
            ' Opening the pipe for writing frees the blocked copy, and the pipe closes when sh
            ' exits, so the copy finishes empty. This happens after the cancel click so that the
            ' click falls while the copy is waiting.
            Assert.True(Process.Start("sh", "-c 'exec 3>""" & Path.Combine(run.App, "slow.dat") & """'").WaitForExit(30000))
            Assert.True(run.Answer("Yes"), "no question to cancel")
            Assert.True(run.Click("終了"), "the install panel did not come back")
            Assert.True(p.WaitForExit(30000))
        End Using
    End Sub

    <Fact>
    Public Sub CancelledCopyRollsBack()
        ' A named pipe: anyone reading slow.dat blocks until some process opens it for writing.
        Process.Start("mkfifo", Path.Combine(run.App, "slow.dat")).WaitForExit()
        CancelInstall(Inst)
        ' The rollback leaves no lib.org and no readme.txt, and restores "old" to lib.txt.
        Assert.Equal({"lib.txt"}, Directory.GetFileSystemEntries(Inst).Select(Function(f) Path.GetFileName(f)))
        Assert.Equal("old", File.ReadAllText(Path.Combine(Inst, "lib.txt")))
        ' The folder this run made goes too.
        CancelInstall(Inst & "2")
        Assert.False(Directory.Exists(Inst & "2"))
    End Sub

    ''' <summary>Installs with Ini, whose install fails midway: the error message, the panel again, only lib.txt left.</summary>
    Private Sub FailInstall(ByVal ini As String, ByVal desktop As Boolean)
        run.Write("setup.ini", ini)
        Using p = run.Start("/install setup.ini")
            If desktop Then Assert.True(run.Click("デスクトップにショートカットアイコンを作成する(&I)"), "no install panel")
            Assert.True(run.Click("インストール開始(&S)"))
            Assert.True(run.Answer("OK"), "no error message")
            Assert.True(run.Click("終了"), "the install panel did not come back")
            Assert.True(p.WaitForExit(30000))
        End Using
        Assert.Equal({"lib.txt"}, Directory.GetFileSystemEntries(Inst).Select(Function(f) Path.GetFileName(f)))
    End Sub

    <Fact>
    Public Sub FailedInstallStepShowsAnErrorAndRollsBack()
        Const Files As String = "File1=readme.txt,$(APPPATH),0,0" & vbCrLf & "File2=tool.txt,$(APPPATH),0,0" & vbCrLf
        ' A copy step that throws: $(WINPATH) has no Windows folder here.
        FailInstall(Ini(Files.Replace("tool.txt,$(APPPATH)", "tool.txt,$(WINPATH)")), False)
        ' A later step that throws: a desktop shortcut entry of two fields.
        FailInstall(Ini(Files).Replace(",,$(APPPATH)\tool.txt" & vbCrLf & "[Files]", vbCrLf & "[Files]"), True)
    End Sub

    <Fact>
    Public Sub UninstallRemovesAllOfIt()
        Install()
        ' With the log gone, Yes removes the uninstall entry that names it, and no other.
        Dim other As String = Path.Combine(run.Root, "registry/LocalMachine/software/microsoft/windows/currentversion/uninstall/other")
        Directory.CreateDirectory(other)
        ' The other entry names the log in the "2" folder, not this one, so its path differs and
        ' it must survive.
        File.WriteAllText(Path.Combine(other, "values.xml"), "<values><value name=""UninstallString"" type=""string"">torteza.exe /u """ & Inst & "2\torteza.log""</value></values>")
        File.Move(LogFile, LogFile & ".bak")
        ' Without the log, the first OK closes the missing-log message, Yes removes this product's
        ' uninstall entry, and the last OK closes the result.
        Using p = run.Start("/uninstall """ & LogFile & """")
            Assert.True(run.Answer("OK"), "no message for the missing log")
            Assert.True(run.Answer("Yes"))
            Assert.True(run.Answer("OK"))
            Assert.True(p.WaitForExit(30000))
        End Using
        Assert.Equal("", run.RegistryKeyText(True, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\tool"))
        Assert.NotEqual("", run.RegistryKeyText(True, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\other"))
        File.Move(LogFile & ".bak", LogFile)
        ' The log named in "/" form.
        Using p = run.Start("/uninstall """ & LogFile & """")
            Assert.True(run.Click("アンインストールの実行(&U)"))
            Assert.True(run.Answer("OK"), "no result message")
            Assert.True(p.WaitForExit(30000))
        End Using
        AssertUninstalled()
    End Sub

    <Fact>
    Public Sub UninstallStringCopiesTheExeToTempAndUninstallsFromThere()
        Install()
        Using p = run.Start("/u """ & Inst & "\torteza.log""", Inst)
            Assert.True(p.WaitForExit(30000))
        End Using
        ' The process that was started has already exited, so the uninstall window comes from the
        ' copy in the Temp folder; WaitFor polls until it shows.
        Assert.True(SetupRun.WaitFor(Function() run.Windows(Remover).Length > 0), "the copy in the temp folder did not start")
        Assert.True(File.Exists(Path.Combine(run.Temp, "torteza.exe")))
        Assert.True(run.Click("アンインストールの実行(&U)"))
        Assert.True(run.Answer("OK"), "no result message")
        Assert.True(SetupRun.WaitFor(Function() run.Windows(Remover).Length = 0))
        AssertUninstalled()
        ' The Temp copy of the exe is gone too once the uninstall ends.
        Assert.False(File.Exists(Path.Combine(run.Temp, "torteza.exe")))
    End Sub

    <Fact>
    Public Sub AddinModeClosesTheEditorFirst()
        ' Processes that run.Start launches inherit this variable, which names windows.tbl under
        ' the run's root.
        Environment.SetEnvironmentVariable("USER32_STUB_WINDOWS", Path.Combine(run.Root, "windows.tbl"))
        run.Write("addin.ini", Ini(InstallFiles, "1"))
        ' No editor: the install panel at once.
        Using p = run.Start("/install addin.ini")
            Assert.True(run.Click("終了"))
            Assert.True(p.WaitForExit(30000))
        End Using
        ' &H10000000 is WS_VISIBLE. With this window present, the install asks to close the editor
        ' first, and Yes closes it before the panel's 終了.
        Dim editor As Integer = CreateWindowEx(0, "Hidemaru32Class", "editor", &H10000000, 0, 0, 0, 0, 0, 0, 0, 0)
        Assert.NotEqual(0, IsWindow(editor))
        Using p = run.Start("/install addin.ini")
            Assert.True(run.Answer("Yes"), "no question to close the editor")
            Assert.True(run.Click("終了"))
            Assert.Equal(0, IsWindow(editor))
            Assert.True(p.WaitForExit(30000))
        End Using
    End Sub

    <Fact>
    Public Sub SwSaveSwCodeAndStartupLeaveTheirFiles()
        Const HmNetEx As String = "Hidemarnet Explorer with FTPS"
        Using p = run.Start("/swsave """ & HmNetEx & """ secret")
            Assert.True(p.WaitForExit(30000))
        End Using
        ' /swsave leaves a non-empty HEInst.pdb in the System folder. HEInst.dat is then made
        ' empty so that /swcode's removal of it can be checked.
        Assert.True(File.ReadAllBytes(Path.Combine(run.System32, "HEInst.pdb")).Length > 0)
        File.WriteAllText(Path.Combine(run.System32, "HEInst.dat"), "")
        ' Both keys get an UninstallKey value and an Other value in the Mono CurrentUser store;
        ' /swcode must remove only UninstallKey.
        For Each key As String In {"software/hidemaruo/hmnetex/config", "software/microsoft/windows/currentversion/uninstall/hmnetex"}
            Directory.CreateDirectory(Path.Combine(run.Home, ".mono/registry/CurrentUser", key))
            File.WriteAllText(Path.Combine(run.Home, ".mono/registry/CurrentUser", key, "values.xml"), "<values><value name=""UninstallKey"" type=""string"">x</value><value name=""Other"" type=""string"">y</value></values>")
        Next
        Using p = run.Start("/swcode """ & HmNetEx & """")
            Assert.True(run.Answer("OK"), "no repair message")
            Assert.True(p.WaitForExit(30000))
        End Using
        Assert.False(File.Exists(Path.Combine(run.System32, "HEInst.dat")))
        Assert.True(File.Exists(Path.Combine(run.System32, "HEInst.pdb")))
        For Each key As String In {"Software\Hidemaruo\hmnetex\Config", "Software\Microsoft\Windows\CurrentVersion\Uninstall\hmnetex"}
            ' The lookahead fails if UninstallKey appears anywhere, and Other must still be there.
            ' Line feeds are removed because "." does not match them.
            Assert.Matches("^(?!.*UninstallKey).*Other", run.RegistryKeyText(False, key).Replace(vbLf, ""))
        Next
        ' The argument has the same four fields as a Startup entry. The job records the shortcut's
        ' path in startup.log in the App folder, written with "\", hence the Replace.
        Using p = run.Start("/startup ""Tool,/opt/tool/tool.exe,/s,/opt/tool/tool.ico""")
            Assert.True(p.WaitForExit(30000))
        End Using
        Dim link As String = Path.Combine(run.Home, ".local/share/StartMenu/Programs/Startup/Tool.lnk")
        Assert.StartsWith("TargetPath=/opt/tool/tool.exe" & vbLf & "Arguments=/s" & vbLf, File.ReadAllText(link))
        Assert.Equal(link, File.ReadAllText(Path.Combine(run.App, "startup.log")).Replace("\", "/"))
        Using p = run.Start("/unstartup ""Tool,/opt/tool/tool.exe,/s,/opt/tool/tool.ico""")
            Assert.True(p.WaitForExit(30000))
        End Using
        Assert.False(File.Exists(link))
        Assert.False(File.Exists(Path.Combine(run.App, "startup.log")))
    End Sub

    <Fact>
    Public Sub AsmRegRegistersTheAddinForComAndUnAsmRegRemovesIt()
        Using p = run.Start("/asmreg """ & run.App & "/missing.dll""")
            Assert.True(p.WaitForExit(30000))
        End Using
        ' The missing file gives "FALSE:NOT ASMFILE". Each run rewrites asmreg.log, so later reads
        ' see only the latest job's "TRUE:".
        Assert.Equal("FALSE:NOT ASMFILE", File.ReadAllText(Path.Combine(run.Temp, "asmreg.log")))
        Using p = run.Start("/asmreg """ & run.App & "/valtebex.dll""")
            Assert.True(p.WaitForExit(30000))
        End Using
        Assert.Equal("TRUE:", File.ReadAllText(Path.Combine(run.Temp, "asmreg.log")))
        AssertAddinRegistered(True)
        Using p = run.Start("/unasmreg """ & run.App & "/valtebex.dll""")
            Assert.True(p.WaitForExit(30000))
        End Using
        Assert.Equal("TRUE:", File.ReadAllText(Path.Combine(run.Temp, "asmreg.log")))
        AssertAddinRegistered(False)
    End Sub

    <Fact>
    Public Sub UnknownArgumentShowsTheErrorMessage()
        ' An unknown job shows an error message box; OK closes it and the process then exits.
        Using p = run.Start("/nosuchjob")
            Assert.True(run.Answer("OK"))
            Assert.True(p.WaitForExit(30000))
        End Using
    End Sub
End Class
