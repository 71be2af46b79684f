Imports System.Diagnostics

''' <summary>
''' A copy of the built setup program in a folder of its own, started as a user starts it: a child process
''' under the test's display, with its own HOME (user registry, shortcuts), machine registry, window table,
''' temp folder (TMPDIR) and System folder (%SystemRoot%\System32). Windows are found, clicked and typed into with xdotool.
''' </summary>
Public Class SetupRun
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "torteza-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly App As String = Path.Combine(Root, "app")
    Public ReadOnly Home As String = Path.Combine(Root, "home")
    Public ReadOnly Temp As String = Path.Combine(Root, "tmp")
    Public ReadOnly System32 As String = Path.Combine(Root, "windows", "System32")

    Public Sub New()
        Directory.CreateDirectory(App)
        Directory.CreateDirectory(Home)
        Directory.CreateDirectory(Temp)
        Directory.CreateDirectory(System32)
        For Each name As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            Select Case Path.GetExtension(name)
                Case ".exe", ".config", ".so"
                    If Path.GetFileName(name).StartsWith("torteza") OrElse name.EndsWith(".so") Then File.Copy(name, Path.Combine(App, Path.GetFileName(name)))
                Case ".dll"
                    If Not Path.GetFileName(name).StartsWith("TorteZa.Tests") Then File.Copy(name, Path.Combine(App, Path.GetFileName(name)))
            End Select
        Next
    End Sub

    ''' <summary>Writes a text file into the program's folder, in Shift-JIS as the setup INI is read.</summary>
    Public Sub Write(ByVal name As String, ByVal text As String)
        File.WriteAllText(Path.Combine(App, name), text, System.Text.Encoding.GetEncoding(932))
    End Sub

    Public Sub SetEnvironment(ByVal env As System.Collections.Specialized.StringDictionary)
        env("MONO_IOMAP") = "all"
        env("HOME") = Home
        env("MONO_REGISTRY_PATH") = Path.Combine(Root, "registry")
        env("USER32_STUB_WINDOWS") = Path.Combine(Root, "windows.tbl")
        env("TMPDIR") = Temp
        env("SystemRoot") = Path.Combine(Root, "windows")
    End Sub

    ''' <summary>
    ''' Runs "mono torteza.exe Args" in Dir (the program's folder unless given). Its output goes to out.txt: left on
    ''' the test host's output, a started program now and then never showed its window.
    ''' </summary>
    Public Function Start(ByVal args As String, Optional ByVal dir As String = Nothing) As Process
        Dim psi As New ProcessStartInfo("sh", "-c 'exec mono torteza.exe " & args & " >>""" & Root & "/out.txt"" 2>&1'") With {.WorkingDirectory = If(dir, App), .UseShellExecute = False}
        SetEnvironment(psi.EnvironmentVariables)
        Return Process.Start(psi)
    End Function

    Private Function XDoTool(ByVal args As String) As String
        Dim psi As New ProcessStartInfo("sh", "-c 'xdotool " & args & "'") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(psi)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>The ids of the shown windows whose title Match takes, oldest first.</summary>
    Public Function Windows(ByVal match As Func(Of String, Boolean)) As String()
        ' xdotool's own name search takes no Japanese, so every window is listed as "id name" and matched here.
        Return (From line In XDoTool("search --onlyvisible --name . | while read w; do echo ""$w $(xdotool getwindowname $w)""; done").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Where match(Mid(line, InStr(line, " ") + 1)) Select line.Split(" "c)(0)).ToArray()
    End Function

    Public Function Windows(ByVal title As String) As String()
        Return Windows(Function(name) name.Contains(title))
    End Function

    ''' <summary>Waits until Done gives True; False when it did not within Seconds (one minute: a start under load is slow).</summary>
    Public Shared Function WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 60) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until done()
            If Now > deadline Then Return False
            Threading.Thread.Sleep(200)
        Loop
        Return True
    End Function

    ''' <summary>Waits until Count windows that Match takes are shown, then points at the newest and does Action there; its id, or "".</summary>
    Private Function Press(ByVal match As Func(Of String, Boolean), ByVal action As String, ByVal count As Integer) As String
        Dim ids As String() = {}
        If Not WaitFor(Function()
                           ids = Windows(match)
                           Return ids.Length >= count
                       End Function) Then
            Return ""
        End If
        Threading.Thread.Sleep(1000)
        ' There is no window manager, so the input goes to the window under the pointer.
        XDoTool("mousemove --window " & ids(ids.Length - 1) & " 5 5 " & action)
        Return ids(ids.Length - 1)
    End Function

    ''' <summary>
    ''' Waits until at least Count windows whose title holds Title are shown, then presses Key in the newest;
    ''' False when they did not come within a minute.
    ''' </summary>
    Public Function PressKey(ByVal title As String, ByVal key As String, Optional ByVal count As Integer = 1) As Boolean
        Return Press(Function(name) name.Contains(title), "key " & key, count) <> ""
    End Function

    ''' <summary>Clicks the shown control (button, check box) whose text is Caption; False when none came.</summary>
    Public Function Click(ByVal caption As String) As Boolean
        Return Press(Function(name) name = caption, "click 1", 1) <> ""
    End Function

    ''' <summary>Clicks Button ("OK", "Yes") of the message box that comes; False when none came or it stayed.</summary>
    Public Function Answer(ByVal button As String) As Boolean
        Dim id As String = Press(Function(name) name = button, "click 1", 1)
        Return id <> "" AndAlso WaitFor(Function() Not Windows(Function(name) True).Contains(id))
    End Function

    ''' <summary>The values.xml text of a registry key as Mono keeps it, "" when the key is missing.</summary>
    Public Function RegistryKeyText(ByVal machine As Boolean, ByVal key As String) As String
        Dim base As String = If(machine, Path.Combine(Root, "registry", "LocalMachine"), Path.Combine(Home, ".mono", "registry", "CurrentUser"))
        Dim file As String = Path.Combine(base, key.ToLowerInvariant().Replace("\", "/"), "values.xml")
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    ''' <summary>
    ''' Ends the processes this run left (those whose environment names Root: also the copies the program started
    ''' itself), then removes its folders.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("sh", "-c 'grep -lsF """ & Root & """ /proc/[0-9]*/environ | cut -d/ -f3 | xargs -r kill -9'").WaitForExit()
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
