''' <summary>
''' Rules of the members that the setup program's jobs rest on.
''' </summary>
Public Class RuleTests
    ''' <summary>
    ''' Each test gets a folder of its own under the temp path, named with a 32-digit GUID so that
    ''' runs never share files.
    ''' </summary>
    Private ReadOnly mstrDir As String = Path.Combine(Path.GetTempPath(), "torteza-rules-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mstrDir)
    End Sub

    <Fact>
    Public Sub InfoLogWritesShiftJisLinesEndingInCrLf()
        ' The log path is a shared field of MainCode, so InfoLog writes wherever the last setter
        ' pointed it.
        TorteZa.MainCode.pstrSetupLogFilename = mstrDir & "\setup.log"
        TorteZa.MainCode.InfoLog("APPTITLE,テスト,app.exe")
        TorteZa.MainCode.InfoLog("COPYFILE," & mstrDir & "\a.txt")
        Dim bytes As Byte() = File.ReadAllBytes(Path.Combine(mstrDir, "setup.log"))
        ' Code page 932 is Shift-JIS, so the Japanese title matches only if InfoLog wrote it in
        ' that encoding.
        Dim text As String = System.Text.Encoding.GetEncoding(932).GetString(bytes)
        ' Both calls must show up in call order, each ended by CR LF, which shows InfoLog appends
        ' rather than overwrites.
        Assert.Equal("APPTITLE,テスト,app.exe" & vbCrLf & "COPYFILE," & mstrDir & "\a.txt" & vbCrLf, text)
    End Sub

    <Fact>
    Public Sub GetIniGivesTheDefaultOnlyForAMissingKey()
        File.WriteAllText(Path.Combine(mstrDir, "setup.ini"), "[Setup]" & vbCrLf & "Title=""題名""" & vbCrLf & "Empty=" & vbCrLf, System.Text.Encoding.GetEncoding(932))
        Dim ini As New TorteZa.inicls
        Dim iniPath As String = mstrDir & "\setup.ini"
        ' Section and key are found regardless of case ("setup" and "TITLE" match [Setup] Title),
        ' and the quotes around the value are stripped.
        Assert.Equal("題名", ini.GetINI("setup", "TITLE", "x", iniPath))
        ' A key that is present but has no value gives "", not the default.
        Assert.Equal("", ini.GetINI("Setup", "Empty", "x", iniPath))
        Assert.Equal("x", ini.GetINI("Setup", "Missing", "x", iniPath))
        ' A whole missing section also falls back to the default.
        Assert.Equal("1", ini.GetINI("Info", "Ver", "1", iniPath))
    End Sub

    <Fact>
    Public Sub StartupAndSystemFolderComeFromTheShellObjectAndSystemRoot()
        Dim home As String = Environment.GetEnvironmentVariable("HOME")
        Environment.SetEnvironmentVariable("HOME", mstrDir)
        Environment.SetEnvironmentVariable("SystemRoot", mstrDir)
        Try
            Dim sys As New TorteZa.clsSystem
            ' The Startup folder is built from HOME with forward slashes.
            Assert.Equal(mstrDir & "/.local/share/StartMenu/Programs/Startup", sys.GetSpecialFolder(TorteZa.clsSystem.GSF.Startup))
            ' The System folder is %SystemRoot% followed by \System32.
            Assert.Equal(mstrDir & "\System32", sys.GetSpecialFolder(TorteZa.clsSystem.GSF.SystemFolder))
        Finally
            ' HOME is put back and SystemRoot cleared so later tests see neither change.
            Environment.SetEnvironmentVariable("HOME", home)
            Environment.SetEnvironmentVariable("SystemRoot", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteFileIsQuietForMissingAndEmptyPaths()
        Dim fs As New TorteZa.FSCls
        ' A file that is not there counts as deleted and gives True, while an empty path gives
        ' False.
        Assert.True(fs.DeleteFile(mstrDir & "\missing.txt", TorteZa.FSCls.FILEDELETEMODE.NoMessage))
        Assert.False(fs.DeleteFile("", TorteZa.FSCls.FILEDELETEMODE.NoMessage))
        File.WriteAllText(Path.Combine(mstrDir, "there.txt"), "x")
        Assert.True(fs.DeleteFile(mstrDir & "\there.txt", TorteZa.FSCls.FILEDELETEMODE.NoMessage))
        Assert.False(File.Exists(Path.Combine(mstrDir, "there.txt")))
    End Sub
End Class
