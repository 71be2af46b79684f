''' <summary>
''' The setup program as a user starts it.
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' Both listed files go to $(APPPATH), and the default folder is one level above it.
    ''' </summary>
    Public Const SampleIni As String = "[Info]" & vbCrLf & "Ver=1" & vbCrLf & "[Setup]" & vbCrLf & "Title=サンプル" & vbCrLf &
        "SetupFilename=tool.txt" & vbCrLf & "DefaultFolder=$(APPPATH)\..\installed" & vbCrLf & "[Files]" & vbCrLf &
        "File1=readme.txt,$(APPPATH),0,0" & vbCrLf & "File2=tool.txt,$(APPPATH),0,0" & vbCrLf

    <Fact>
    Public Sub InstallOpensThePanelWithTheIniTitle()
        Using run As New SetupRun
            run.Write("setup.ini", SampleIni)
            run.Write("readme.txt", "readme")
            run.Write("tool.txt", "tool")
            Using p = run.Start("/install setup.ini")
                ' The panel's title is the INI Title followed by " インストール", and PressKey waits up
                ' to a minute for it to show.
                Assert.True(run.PressKey("サンプル インストール", "Escape"), "the install panel did not open")
                ' The program must still be running after the key, and is then killed so the run's
                ' folders can be removed.
                Assert.False(p.HasExited)
                p.Kill()
            End Using
        End Using
    End Sub
End Class
