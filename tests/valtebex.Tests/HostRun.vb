''' <summary>
''' The host example (HostExample.exe) run inside the test process, as the editor calls the add-in: on a thread of its
''' own, from a first start (no user settings; the templates under Root), while the test drives the forms it opens as
''' the user does (clicks and keys on the form's own thread). The test process has a HOME of its own (home.runsettings),
''' so the user registry is $HOME/.mono/registry under the output folder.
''' </summary>
Public Class HostRun
    Implements IDisposable

    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal parent As Integer, ByVal after As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal cls As String, <MarshalAs(UnmanagedType.LPStr)> ByVal title As String) As Integer
    Private Declare Function GetPostedMessageCount Lib "user32" (ByVal hwnd As Integer, ByVal msg As Integer) As Integer

    Public Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Root As String = Path.Combine(Bin, "run", Guid.NewGuid().ToString("N"))
    Private mthHost As Thread
    Private mstrOut As String = ""
    Private mintBusy As Integer
    Private mexStep As Exception
    Private Shared ReadOnly mfldShown As FieldInfo = GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance)

    Public Sub New()
        Directory.CreateDirectory(Root)
        Environment.SetEnvironmentVariable("USER32_STUB_WINDOWS", Path.Combine(Root, "windows"))
        ' No version, template folder or zoom yet (set empty: Mono removes deleted keys from disk at once, which a
        ' test process that is still ending may be writing); the templates go under Root.
        For Each name As String In {"Version", "TemplatePath", "ParList", "MyPath"}
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\Evdeza\Valtebex\Conf", name, If(name = "MyPath", Root, ""))
        Next
        valtebex.MainCode.ViewPar = 0   ' the zoom a former window left, as in a newly started editor
        Dim saved As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Evdeza\Valtebex")
        saved.DeleteValue("PrevWinLeft", False) : saved.DeleteValue("PrevWinTop", False)   ' no place of a former preview window
    End Sub

    Public Function Hpt(Optional ByVal name As String = "サンプル（袋綴じ印刷横書き用）") As String
        Return File.ReadAllText(Path.Combine(Root, "Template", name & ".hpt"), Text.Encoding.GetEncoding(932))
    End Function

    Public Sub Start(ByVal ParamArray args() As String)
        mthHost = New Thread(Sub()
                                 Dim w As New StringWriter
                                 Console.SetOut(w)
                                 Try
                                     AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(Bin, "HostExample.exe"), args)
                                 Catch ex As Exception
                                     w.WriteLine(ex.ToString())
                                 End Try
                                 mstrOut = w.ToString()
                             End Sub)
        mthHost.SetApartmentState(ApartmentState.STA)
        mthHost.Start()
    End Sub

    ''' <summary>What the host printed once the member returned: the value, then MainCls.ErrorMessage.</summary>
    Public Function Result() As String()
        Assert.True(mthHost.Join(60000), "the member did not return")
        Return (From line In mstrOut.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries) Select line.Substring(line.IndexOf("=") + 1)).ToArray()
    End Function

    ''' <summary>The newest shown form of that name (or class name, e.g. MessageBoxForm), once it has loaded.</summary>
    Public Function Form(ByVal name As String) As Form
        For i As Integer = 1 To 300
            Try
                ' Mono marks a form shown once its Load has run and it is on screen.
                Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) (x.Name = name OrElse x.GetType().Name = name) AndAlso x.Visible AndAlso CBool(mfldShown.GetValue(x)))
                If f IsNot Nothing Then Return f
            Catch ex As InvalidOperationException
            End Try
            Thread.Sleep(100)
        Next
        Throw New TimeoutException(name & " did not come; open: " & String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(x) x.Name & "/" & x.Visible & "/" & CBool(mfldShown.GetValue(x)))))
    End Function

    ''' <summary>Does a step on the form's thread without waiting for it (it may open a dialog); Idle waits for all.
    ''' Like the user's input, it runs in the host's culture: the test thread's does not flow with it.</summary>
    Public Sub Act(ByVal f As Control, ByVal stepDo As Action)
        Interlocked.Increment(mintBusy)
        Dim flow As AsyncFlowControl = ExecutionContext.SuppressFlow()
        f.BeginInvoke(Sub()
                          Try
                              stepDo()
                          Catch ex As Exception
                              mexStep = ex
                          Finally
                              Interlocked.Decrement(mintBusy)
                          End Try
                      End Sub)
        flow.Undo()
    End Sub

    Public Sub Idle()
        For i As Integer = 1 To 300
            If mexStep IsNot Nothing Then Throw New Exception("a step failed", mexStep)
            If mintBusy = 0 Then Return
            Thread.Sleep(100)
        Next
        Throw New TimeoutException("busy")
    End Sub

    ''' <summary>Does a step that opens no dialog on the form's thread, and waits for it.</summary>
    Public Sub Run(ByVal f As Control, ByVal stepDo As Action)
        f.Invoke(stepDo)
    End Sub

    Public Function Read(Of T)(ByVal f As Control, ByVal value As Func(Of T)) As T
        Return CType(f.Invoke(value), T)
    End Function

    ''' <summary>Clicks the button of that name or text on the form.</summary>
    Public Sub Click(ByVal f As Form, ByVal button As String)
        Act(f, Sub()
                   Dim b As Button = f.Controls.Find(button, True).OfType(Of Button).FirstOrDefault()
                   If b Is Nothing Then b = f.Controls.OfType(Of Button).First(Function(x) x.Text = button)
                   b.PerformClick()
               End Sub)
    End Sub

    ''' <summary>Answers the message box that comes up with the button of that text.</summary>
    Public Sub Answer(ByVal button As String)
        Dim box As Form = Form("MessageBoxForm")
        Click(box, button)
        For i As Integer = 1 To 100
            If Not box.Visible Then Return
            Thread.Sleep(100)
        Next
    End Sub

    Public Sub Tool(ByVal f As valtebex.PrevWin, ByVal item As String)
        ' Mono's PerformClick of a tool strip item does not raise the strip's ItemClicked, as a mouse click does.
        Act(f, Sub() Raise(f.ToolBar, "OnItemClicked", New ToolStripItemClickedEventArgs(f.ToolBar.Items(item))))
    End Sub

    ''' <summary>Raises an event on a control as the window system does (e.g. "OnMouseDown").</summary>
    Public Shared Sub Raise(ByVal c As Control, ByVal handler As String, ByVal e As EventArgs)
        c.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>Button messages posted to the editor's button of that caption (down and up are one click each).</summary>
    Public Function Clicks(ByVal caption As String) As Integer
        Dim hwnd As Integer = FindWindowEx(FindWindowEx(0, 0, "Hidemaru32Class", Nothing), 0, Nothing, caption)
        Return GetPostedMessageCount(hwnd, &H201) + GetPostedMessageCount(hwnd, &H202)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If mthHost IsNot Nothing AndAlso mthHost.IsAlive Then
            For Each f As Form In Application.OpenForms.Cast(Of Form).Reverse().ToArray()
                f.BeginInvoke(Sub() f.Close())
            Next
            mthHost.Join(10000)
        End If
        Directory.Delete(Root, True)
    End Sub
End Class
