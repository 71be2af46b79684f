''' <summary>
''' Each job of the add-in, started from the host example as the editor starts it and driven as the user drives it.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new JobTests for every test, so each test drives its own HostRun, and Dispose
    ''' releases it when the test ends.
    ''' </summary>
    Private ReadOnly mobjRun As New HostRun

    <Fact>
    Public Sub FirstStartWritesPathsVersionAndSampleTemplates()
        mobjRun.Start("version")
        Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(GetType(MainCls).Assembly.Location)
        ' The & operator joins the three parts as text with no separator, so version 1.0.0 gives
        ' "100".
        Dim digits As String = info.FileMajorPart & info.FileMinorPart & info.FileBuildPart
        Assert.Equal(CStr(CInt(digits)), mobjRun.Result()(0))
        Dim conf As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Evdeza\Valtebex\Conf")
        ' AppPath is stored with backslashes even where the folder name comes back with forward
        ' slashes, so the expected value is converted the same way.
        Assert.Equal(Path.GetDirectoryName(info.FileName).Replace("/", "\"), conf.GetValue("AppPath"))
        Assert.Equal(digits, conf.GetValue("Version"))
        ' Three sample templates whose names start with サンプル are written to the Template folder
        ' under Root on the first start.
        Assert.Equal(3, Directory.GetFiles(Path.Combine(mobjRun.Root, "Template"), "サンプル*.hpt").Length)
    End Sub

    ''' <summary>
    ''' Each row gives a button that closes the preview, the result code the job returns for it, and
    ''' how often the host's layout-edit button is clicked. Only edit mode clicks it, and it clicks
    ''' twice.
    ''' </summary>
    <Theory, InlineData("TB_PRINT", "3", 0), InlineData("TB_PREPRINT", "4", 0), InlineData("TB_EDITMODE", "0", 2)>
    Public Sub PreviewShowsThePaperTurnsPagesZoomsAndCloses(ByVal button As String, ByVal code As String, ByVal clicks As Integer)
        Dim text As String = Path.Combine(mobjRun.Root, "text.txt")
        ' Four hundred lines fill the four pages that the status bar reports later.
        File.WriteAllLines(text, Enumerable.Repeat("line", 400))
        mobjRun.Start("preview", "/text:" & text)
        Dim f As PrevWin = mobjRun.Form("PrevWin")
        ' A4 from the printer's caps (4960 x 7016 at 600 dpi) shown at the screen's 96 dpi.
        Assert.Equal(New Size(794, 1123), mobjRun.Read(f, Function() f.Paper.Size))
        ' A first window is three quarters of the screen, in its centre.
        Dim screen As Size = Windows.Forms.Screen.PrimaryScreen.Bounds.Size
        ' Integer division keeps the arithmetic whole. A 1920 x 1080 screen gives a 1440 x 810
        ' window at (240, 135).
        Assert.Equal(New Point((screen.Width - 3 * screen.Width \ 4) \ 2, (screen.Height - 3 * screen.Height \ 4) \ 2), mobjRun.Read(f, Function() f.Location))
        ' Dragging the page 100 px up leaves the scroll bar 100 down; the page box takes digits only.
        Dim letter As New KeyPressEventArgs("a"c)
        mobjRun.Run(f, Sub()
                           HostRun.Raise(f.Paper, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 300, 0))
                           HostRun.Raise(f.Paper, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 100, 200, 0))
                           HostRun.Raise(f.Paper, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 100, 200, 0))
                           HostRun.Raise(CType(f.ToolBar.Items("TB_PAGENO"), ToolStripTextBox).TextBox, "OnKeyPress", letter)
                       End Sub)
        Assert.Equal(100, mobjRun.Read(f, Function() f.NSScroll.Value))
        Assert.True(letter.Handled)
        mobjRun.Run(f, Sub() CType(f.ToolBar.Items("TB_PARLIST"), ToolStripComboBox).SelectedItem = "50%")
        ' At 50% the 794 px paper width halves to 397.
        Assert.Equal(397, mobjRun.Read(f, Function() f.Paper.Width))
        mobjRun.Tool(f, "TB_PAGEUP")
        mobjRun.Idle()
        ' The status text is read only after the idle pass, and its trailing padding is trimmed.
        ' Four pages in all come from the 400-line text.
        Assert.Equal(" ページ ： 2/4", mobjRun.Read(f, Function() f.StatusBar.Items("OriType").Text.TrimEnd()))
        mobjRun.Tool(f, button)
        Assert.Equal(code, mobjRun.Result()(0))
        Assert.Equal(clicks, mobjRun.Clicks("レイアウト編集"))
    End Sub

    <Fact>
    Public Sub ChangeModeFromEditClicksTheHostsPreviewButton()
        ' Edit mode is started directly, so TB_PREVMODE must leave with code "0" and hand back to
        ' the host by clicking its preview button twice.
        mobjRun.Start("edit")
        mobjRun.Tool(mobjRun.Form("PrevWin"), "TB_PREVMODE")
        Assert.Equal("0", mobjRun.Result()(0))
        Assert.Equal(2, mobjRun.Clicks("プレビュー"))
    End Sub

    <Fact>
    Public Sub EditAddsMovesAndDeletesABoxWithUndoAndRedo()
        mobjRun.Start("edit")
        Dim f As PrevWin = mobjRun.Form("PrevWin")
        ' TB_DOC opens the add dialog, and its OK key adds the box that the template then lists as
        ' number 3.
        mobjRun.Tool(f, "TB_DOC")
        mobjRun.Click(mobjRun.Form("AddSelectWin"), "OkKey")
        mobjRun.Idle()
        Assert.Contains("ボックス No.3", mobjRun.Hpt())
        ' Dragged 100 px right and 200 px down from the visible top-left corner where it was added.
        mobjRun.Run(f, Sub()
                           HostRun.Raise(f.Paper, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 40, 40, 0))
                           HostRun.Raise(f.Paper, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 140, 240, 0))
                           HostRun.Raise(f.Paper, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 140, 240, 0))
                       End Sub)
        Dim moved As String = mobjRun.Hpt()
        ' The pattern fixes both coordinate lines directly under the [Box3] header, in x then y
        ' order, as they stand after the drag.
        Assert.Matches("\[Box3\]\r\nx=30\r\ny=57\r\n", moved)
        mobjRun.Tool(f, "TB_GOMI")
        ' Deleting needs a Yes to the confirmation before the box leaves the template.
        mobjRun.Answer("Yes")
        mobjRun.Idle()
        Assert.DoesNotContain("[Box3]", mobjRun.Hpt())
        mobjRun.Tool(f, "TB_UNDO")
        mobjRun.Idle()
        ' Undo has to bring back the exact text from after the move, so the restored box keeps its
        ' dragged position, not the one it was added at.
        Assert.Equal(moved, mobjRun.Hpt())
        mobjRun.Tool(f, "TB_REDO")
        mobjRun.Idle()
        Assert.DoesNotContain("[Box3]", mobjRun.Hpt())
        mobjRun.Tool(f, "TB_END")
        ' Ending the edit also asks for confirmation, and a Yes gives result "0".
        mobjRun.Answer("Yes")
        Assert.Equal("0", mobjRun.Result()(0))
    End Sub

    <Fact>
    Public Sub PropertyDialogsWriteBodiesAndBoxesToTheTemplate()
        mobjRun.Start("edit")
        Dim f As PrevWin = mobjRun.Form("PrevWin")
        ' Each Tab moves the selection on before TB_PROP. The first opens the body dialog, the
        ' second the sub-body dialog and the third the box dialog, so the order of these three
        ' blocks matters.
        mobjRun.Run(f, Sub() HostRun.Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Tab)))
        mobjRun.Tool(f, "TB_PROP")
        Dim body As BodyProWin = mobjRun.Form("BodyProWin")
        ' Four columns keep 20 mm each when the gap box is left.
        mobjRun.Run(body, Sub()
                              body.ColsOpt.Value = 4
                              body.ColSpan.Value = 40
                              ' Raising OnValidating makes the gap box check the 40 just typed
                              ' against the paper width.
                              HostRun.Raise(body.ColSpan, "OnValidating", New ComponentModel.CancelEventArgs)
                          End Sub)
        ' Paper width, less the two side margins and the three gaps between four columns, divided
        ' by four, is the width left to each column.
        Assert.InRange(mobjRun.Read(body, Function() (HPTCode.HPTForm.DeviceSection.PaperWidthMM - body.SizeOpt2.Value - body.SizeOpt3.Value - 3 * body.ColSpan.Value) / 4), 20, 21)
        mobjRun.Click(body, "CancelKey")
        mobjRun.Idle()
        mobjRun.Tool(f, "TB_PROP")
        body = mobjRun.Form("BodyProWin")
        mobjRun.Run(body, Sub() body.ColsOpt.Value = 2)
        mobjRun.Click(body, "OkKey")
        mobjRun.Idle()
        Assert.Contains("Column=2" & vbCrLf & "ColumnInterval=10", mobjRun.Hpt())
        mobjRun.Run(f, Sub() HostRun.Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Tab)))
        mobjRun.Tool(f, "TB_PROP")
        Dim subBody As SubBodyProWin = mobjRun.Form("SubBodyProWin")
        mobjRun.Run(subBody, Sub() subBody.SizeOpt0.Value = 60)
        mobjRun.Click(subBody, "OkKey")
        mobjRun.Idle()
        Assert.Matches("\[Body2\]\r\nx=60\r\n", mobjRun.Hpt())
        mobjRun.Run(f, Sub() HostRun.Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Tab)))
        mobjRun.Tool(f, "TB_PROP")
        Dim box As BoxProWin = mobjRun.Form("BoxProWin")
        mobjRun.Run(box, Sub()
                             box.TextMode.SelectedIndex = 0
                             box.BoxText.Text = "見出し"
                             ' The box dialog must still accept an empty character-set field on
                             ' OK.
                             box.FontCharSetOpt.Text = ""
                         End Sub)
        mobjRun.Click(box, "OkKey")
        mobjRun.Idle()
        ' The box text is saved inside double quotes.
        Assert.Contains("text=""見出し""", mobjRun.Hpt())
        mobjRun.Tool(f, "TB_END")
        mobjRun.Answer("Yes")
        Assert.Equal("0", mobjRun.Result()(0))
    End Sub

    <Fact>
    Public Sub KeyConfWinStoresTheKeysInTheRegistry()
        mobjRun.Start("preview")
        Dim f As PrevWin = mobjRun.Form("PrevWin")
        mobjRun.Tool(f, "TB_SETUP")
        Dim kc As KeyConfWin = mobjRun.Form("KeyConfWin")
        ' Ctrl+F5 is pressed in the print key box while the preview is open.
        mobjRun.Run(kc, Sub() HostRun.Raise(kc.PrintKeyBox, "OnKeyDown", New KeyEventArgs(Keys.F5 Or Keys.Control)))
        mobjRun.Click(kc, "OkKey")
        mobjRun.Idle()
        Dim conf As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Evdeza\Valtebex\Conf")
        ' The key is stored as 116, the value of Keys.F5, and the Control modifier separately as
        ' mask 2. That is the same mask that ConvKeyCodeToText reads as Ctrl.
        Assert.Equal({116, 2}, {conf.GetValue("PrintKey"), conf.GetValue("PrintMaskKey")})
        ' The print button's tooltip shows the new key text at once, without a restart.
        Assert.Equal("印刷実行 (Ctrl+F5)", mobjRun.Read(f, Function() f.ToolBar.Items("TB_PRINT").ToolTipText))
        ' Delete clears the key; the preview goes on, and so does the next one.
        mobjRun.Tool(f, "TB_SETUP")
        kc = mobjRun.Form("KeyConfWin")
        mobjRun.Run(kc, Sub() HostRun.Raise(kc.PrintKeyBox, "OnKeyDown", New KeyEventArgs(Keys.Delete)))
        mobjRun.Click(kc, "OkKey")
        mobjRun.Idle()
        ' Delete stores -1 for both the key and its mask.
        Assert.Equal({-1, -1}, {conf.GetValue("PrintKey"), conf.GetValue("PrintMaskKey")})
        mobjRun.Tool(f, "TB_PRINT")
        ' With no key assigned, the print button still prints and returns "3".
        Assert.Equal("3", mobjRun.Result()(0))
        mobjRun.Start("preview")
        f = mobjRun.Form("PrevWin")
        ' A preview started after the key was cleared still builds its print button.
        Assert.True(mobjRun.Read(f, Function() f.ToolBar.Items.ContainsKey("TB_PRINT")))
        mobjRun.Tool(f, "TB_END")
        Assert.Equal("0", mobjRun.Result()(0))
    End Sub

    <Fact>
    Public Sub SetupMovesTheTemplatesToANewTemplateFolder()
        Dim target As String = Path.Combine(mobjRun.Root, "new") & "\Template"
        mobjRun.Start("setup")
        Dim f As Form = mobjRun.Form("frmMoveWin")
        ' Find searches nested controls too, because the text box sits below the form's top level.
        mobjRun.Run(f, Sub() f.Controls.Find("NewDirText", True)(0).Text = target)
        mobjRun.Click(f, "OkKey")
        mobjRun.Answer("Yes")
        ' The move asks for one Yes to confirm and then shows one OK notice.
        mobjRun.Answer("OK")
        Assert.Equal("True", mobjRun.Result()(0))
        Assert.Equal(3, Directory.GetFiles(target.Replace("\", "/"), "*.hpt").Length)
        ' Every template leaves the old folder, which is left empty.
        Assert.Empty(Directory.GetFiles(Path.Combine(mobjRun.Root, "Template")))
        Assert.Equal(target, Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Evdeza\Valtebex\Conf", "TemplatePath", ""))
        ' A template that cannot be overwritten in the next folder stays where it was.
        Dim name As String = "サンプル（袋綴じ印刷横書き用）.hpt"
        Dim other As String = Path.Combine(mobjRun.Root, "other", "Template")
        Directory.CreateDirectory(other)
        ' FileShare.None keeps this file open and locked, so the move cannot overwrite it.
        Using held As New FileStream(Path.Combine(other, name), FileMode.Create, FileAccess.Write, FileShare.None)
            mobjRun.Start("setup")
            f = mobjRun.Form("frmMoveWin")
            mobjRun.Run(f, Sub() f.Controls.Find("NewDirText", True)(0).Text = other.Replace("/", "\"))
            mobjRun.Click(f, "OkKey")
            mobjRun.Answer("Yes")
            ' This move needs one more Yes and one more OK than the first, and its result is still
            ' "True".
            mobjRun.Answer("Yes")
            mobjRun.Answer("OK")
            mobjRun.Answer("OK")
            Assert.Equal("True", mobjRun.Result()(0))
        End Using
        ' The template that could not be replaced is still in the folder it came from.
        Assert.True(File.Exists(Path.Combine(target.Replace("\", "/"), name)))
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndTheHostApiVersion()
        mobjRun.Start("about")
        Dim f As AboutWin = mobjRun.Form("AboutWin")
        ' Both labels are read on the form's side through Read.
        Assert.Equal({"Version 1.00", "秀丸API Version 8.95"}, mobjRun.Read(f, Function() {f.AppVer.Text, f.HMAPIVer.Text}))
        mobjRun.Click(f, "OkKey")
        ' Closing the about box with OK gives "True".
        Assert.Equal("True", mobjRun.Result()(0))
    End Sub

    ''' <summary>
    ''' OK runs the script and returns "1". Cancel returns "2" and runs nothing.
    ''' </summary>
    <Theory, InlineData("OK", "1"), InlineData("Cancel", "2")>
    Public Sub CheckVersionStartsTheScriptWithTitleVersionAndAddressOnOK(ByVal button As String, ByVal code As String)
        Dim args As String = Path.Combine(mobjRun.Root, "args.txt")
        mobjRun.Start("checkversion")
        ' The message box has to be open before the script file is written and before it is
        ' answered.
        mobjRun.Form("MessageBoxForm")
        ' The version-check script is not here: a stand-in under its name records what it is given.
        Dim script As String = MainCode.pstrVCScriptPath.Replace("\", "/")
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > '" & args & "'" & vbLf)
        ' chmod marks the script as executable, so Process can start it through its #! line.
        Process.Start("chmod", "+x """ & script & """").WaitForExit()
        mobjRun.Answer(button)
        Assert.Equal(code, mobjRun.Result()(0))
        If code = "1" Then
            ' The script runs apart from the job, so the test waits up to 50 x 100 ms, five
            ' seconds, for its output.
            For i As Integer = 1 To 50
                If File.Exists(args) Then Exit For
                Thread.Sleep(100)
            Next
            ' The script is passed the name, the version digits "100" and the download address,
            ' one per line.
            Assert.Equal({"valtebex", "100", "http://publisher.example/software/valtebex.html#download"}, File.ReadAllLines(args))
        Else
            Assert.False(File.Exists(args))
        End If
        File.Delete(script)
    End Sub

    <Theory, InlineData("dialog", "1", ""), InlineData("dialog Other", "-1", "呼び出し元が許可されたアプリケーションではありません。")>
    Public Sub ShowDialogAnswersOnlyForTheEditorsWindow(ByVal command As String, ByVal code As String, ByVal message As String)
        ' Splitting on the space passes "Other" as a second argument. That run returns -1 and a
        ' message saying the caller is not a permitted application.
        mobjRun.Start(command.Split(" "c))
        Assert.Equal({code, message}, mobjRun.Result())
    End Sub

    <Fact>
    Public Sub PageOrderGivesTheBookletOrderAndRefusesNoPages()
        ' The arguments are page count, calculation mode, opening mode and cover. The second call
        ' matches the 2, 1, True, 4 row of the theory below.
        mobjRun.Start("pageorder", "8", "1", "0", "False")
        Assert.Equal("True", mobjRun.Result()(0))
        Assert.Equal("1,8,7,2,3,6,5,4", Order(MainCode.pclsBook))
        mobjRun.Start("pageorder", "4", "2", "1", "True")
        Assert.Equal("True", mobjRun.Result()(0))
        ' Blank pages are reported as 0, so four pages with a cover still fill eight slots.
        Assert.Equal("3,0,1,2,0,4,0,0", Order(MainCode.pclsBook))
        ' Zero pages makes the job report "False".
        mobjRun.Start("pageorder", "0")
        Assert.Equal("False", mobjRun.Result()(0))
    End Sub

    <Theory>
    <InlineData(0, 0, False, 5, "1,2,3,4,5,0,0,0")>
    <InlineData(1, 1, False, 8, "8,1,2,7,6,3,4,5")>
    <InlineData(2, 0, False, 8, "1,4,3,2,5,8,7,6")>
    <InlineData(2, 1, True, 4, "3,0,1,2,0,4,0,0")>
    Public Sub CalcPageOrderPadsToWholeSheetsAndOrdersThem(ByVal calc As Integer, ByVal open As Integer, ByVal cover As Boolean, ByVal pages As Integer, ByVal order As String)
        ' CalcPageOrder works from these four properties alone, so each row sets all of them
        ' first.
        Dim book As New clsBook With {.CalcMode = calc, .OpenMode = open, .Cover = cover, .AllPageCount = pages}
        Assert.True(book.CalcPageOrder())
        Assert.Equal(order, Me.Order(book))
    End Sub

    Private Function Order(ByVal book As clsBook) As String
        Dim pages As New List(Of Long)
        Dim first, second As Long
        ' Pair numbers start at 1. Each call fills two pages, and the loop ends when GetPageOrder
        ' returns False.
        While book.GetPageOrder(pages.Count \ 2 + 1, first, second)
            pages.AddRange({first, second})
        End While
        Return String.Join(",", pages)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjRun.Dispose()
    End Sub
End Class
