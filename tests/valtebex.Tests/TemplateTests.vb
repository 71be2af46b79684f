Imports System.Runtime.InteropServices

''' <summary>
''' Templates through the profile API (kernel32 stand-in) and the host's print dialog through the window
''' table (user32 stand-in), as the add-in's own classes use them.
''' </summary>
Public Class TemplateTests
    Private Declare Unicode Function CreateWindowEx Lib "user32" Alias "CreateWindowExW" (ByVal dwExStyle As Integer,
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpWindowName As String,
        ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer,
        ByVal hWndParent As Integer, ByVal hMenu As Integer, ByVal hInstance As Integer, ByVal lpParam As Integer) As Integer
    Private Declare Function DestroyWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' Every public field of the device, body and box sections becomes name=value text, one line
    ''' per section. Comparing two snapshots therefore checks each field.
    ''' </summary>
    Private Shared Function Snapshot() As String
        Dim form As valtebex.HPTCode.HIDEMARU_PRINT_TAMPLATE = valtebex.HPTCode.HPTForm
        Dim items As New List(Of Object) From {form.DeviceSection}
        items.AddRange(form.BodySection.Cast(Of Object))
        items.AddRange(form.BoxSection.Cast(Of Object))
        Return String.Join(vbLf, items.Select(Function(item) String.Join("|", item.GetType().GetFields().Select(Function(f) f.Name & "=" & Convert.ToString(f.GetValue(item))))))
    End Function

    <Fact>
    Public Sub ShiftJisTemplateLoadsAndSavesBackWithTheSameValues()
        ' A new folder name under the temp path keeps runs apart.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "hpt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        valtebex.MainCode.pstrTemplatePath = dir
        ' The template path and paper DPI are set before the sample templates are made and loaded.
        valtebex.MainCode.pintPaperDPI = 96
        Dim hpt As New valtebex.HPTCls
        hpt.MakeSampleHPT400()
        hpt.LoadHPT(dir & "\サンプル（袋綴じ印刷縦書き用）.hpt")
        valtebex.HPTCode.HPTForm.BoxSection(1).Text = "a=b"   ' a value holding "="
        Dim loaded As String = Snapshot()
        Assert.Contains("FontName=ＭＳ Ｐゴシック", loaded)
        hpt.SaveHPT2("写し")
        ' The saved file is read as code page 932. Its keys are lower case and its text values are
        ' quoted, unlike the field names in the snapshot.
        Dim saved As String = File.ReadAllText(Path.Combine(dir, "写し.hpt"), System.Text.Encoding.GetEncoding(932))
        Assert.Contains("fontname=""ＭＳ Ｐゴシック""", saved)
        hpt.LoadHPT(dir & "\写し.hpt")
        ' Reloading the saved copy must reproduce every field, the text holding "=" included.
        Assert.Equal(loaded, Snapshot())
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub PrintDialogIsTheWindowTitledLikeItBesideTheEditor()
        Dim desktop As Integer = CreateWindowEx(0, "Desktop", "desktop", 0, 0, 0, 800, 600, 0, 0, 0, 0)
        Dim editor As Integer = CreateWindowEx(0, "Hidemaru32Class", "無題", 0, 0, 0, 640, 480, desktop, 0, 0, 0)
        Dim hm As New valtebex.HidemaruCls
        ' No print dialog exists yet, so the lookup returns 0.
        Assert.Equal(0, hm.GetPrintDlgHwnd(editor))
        ' This dialog-class window has no parent and its title lacks the " - 印刷" ending, so it
        ' must not be returned.
        Dim other As Integer = CreateWindowEx(0, "#32770", "秀丸パブリッシャー", 0, 0, 0, 300, 200, 0, 0, 0, 0)
        Dim dialog As Integer = CreateWindowEx(0, "#32770", "秀丸パブリッシャー - 印刷", 0, 0, 0, 300, 200, desktop, 0, 0, 0)
        ' The window of class #32770 titled with " - 印刷" under the editor's parent is the one
        ' returned.
        Assert.Equal(dialog, hm.GetPrintDlgHwnd(editor))
        ' Starting from the top window itself finds nothing.
        Assert.Equal(0, hm.GetPrintDlgHwnd(desktop))
        For Each hwnd As Integer In {dialog, other, editor, desktop}
            DestroyWindow(hwnd)
        Next
    End Sub
End Class
