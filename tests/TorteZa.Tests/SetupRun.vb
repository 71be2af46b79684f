Imports System.Diagnostics

''' <summary>
''' A copy of the built setup program in a folder of its own, started as a user starts it: a child process
''' under the test's display, with its own HOME (user registry, shortcuts), machine registry and window table.
''' Windows are found and keys pressed with xdotool.
''' </summary>
Public Class SetupRun
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "torteza-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly App As String = Path.Combine(Root, "app")
    Public ReadOnly Home As String = Path.Combine(Root, "home")

    Public Sub New()
        Directory.CreateDirectory(App)
        Directory.CreateDirectory(Home)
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
        env("USER32_STUB_WINDOWS") = Path.Combine(Root, "windows")
    End Sub

    Public Function Start(ByVal args As String) As Process
        Dim psi As New ProcessStartInfo("mono", "torteza.exe " & args) With {.WorkingDirectory = App, .UseShellExecute = False}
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

    ''' <summary>
    ''' Waits until at least Count windows whose title holds Title are open, then presses Key in the newest;
    ''' False when they did not come within Seconds.
    ''' </summary>
    Public Function PressKey(ByVal title As String, ByVal key As String, Optional ByVal count As Integer = 1, Optional ByVal seconds As Integer = 30) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do
            ' xdotool's own name search takes no Japanese, so every window is listed as "id name" and matched here.
            Dim ids As String() = (From line In XDoTool("search --name . | while read w; do echo ""$w $(xdotool getwindowname $w)""; done").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                                   Where line.Contains(title) Select line.Split(" "c)(0)).ToArray()
            If ids.Length >= count Then
                Threading.Thread.Sleep(1000)
                XDoTool("windowactivate --sync " & ids(ids.Length - 1))
                XDoTool("key " & key)
                Return True
            End If
            Threading.Thread.Sleep(300)
        Loop While Now < deadline
        Return False
    End Function

    ''' <summary>The values.xml text of a registry key as Mono keeps it, "" when the key is missing.</summary>
    Public Function RegistryKeyText(ByVal machine As Boolean, ByVal key As String) As String
        Dim base As String = If(machine, Path.Combine(Root, "registry", "LocalMachine"), Path.Combine(Home, ".mono", "registry", "CurrentUser"))
        Dim file As String = Path.Combine(base, key.ToLowerInvariant().Replace("\", "/"), "values.xml")
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
