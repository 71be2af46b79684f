' Stands in for the host text editor's side of a call into valtebex: it makes the editor's window
' (with its preview and layout-edit buttons), writes what the editor writes before it calls,
' creates MainCls with CreateObject as the editor does, calls the member named on the command
' line and prints what comes back and MainCls.ErrorMessage.
'   HostExample <member> [args] [/text:<file>] [/hpt:<template>] [/pages:<PrintPage>,<StartPage>,<EndPage>]
'   member: preview | edit | about | setup | checkversion | version
'           dialog [<window class>]  (the caller window's class; default the editor's)
'           pageorder <total> [<calc> <open> <cover>]
'   /text: the text the editor holds (the API stand-in reads the file HOSTAPI_TEXT names).
Module HostMain
    Private Declare Unicode Function CreateWindowEx Lib "user32" Alias "CreateWindowExW" ( _
        ByVal dwExStyle As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpClassName As String, _
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lpWindowName As String, _
        ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, _
        ByVal nHeight As Integer, ByVal hWndParent As Integer, ByVal hMenu As Integer, _
        ByVal hInstance As Integer, ByVal lpParam As Integer) As Integer
    Private Declare Unicode Function CreateDC Lib "GDI32" Alias "CreateDCW" ( _
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lpszDriver As String, _
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lpszDevice As String, _
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lpszOutput As String, _
        ByVal lpInitData As Integer) As Integer

    Private Const EDITOR_CLASS As String = "Hidemaru32Class"

    <STAThread()> _
    Sub Main(ByVal args() As String)
        Dim strHPT As String = "サンプル（袋綴じ印刷横書き用）"
        Dim strPages() As String = {"0", "0", "0"}
        Dim colArgs As New List(Of String)
        For Each strArg As String In args
            If strArg.StartsWith("/text:") Then
                Environment.SetEnvironmentVariable("HOSTAPI_TEXT", IO.Path.GetFullPath(strArg.Substring(6)))
            ElseIf strArg.StartsWith("/hpt:") Then
                strHPT = strArg.Substring(5)
            ElseIf strArg.StartsWith("/pages:") Then
                strPages = strArg.Substring(7).Split(","c)
            Else
                colArgs.Add(strArg)
            End If
        Next
        If colArgs.Count = 0 Then
            Console.WriteLine("HostExample <member> [args] [/text:<file>] [/hpt:<template>] [/pages:<PrintPage>,<StartPage>,<EndPage>]")
            Return
        End If

        'エディタのウィンドウと、モード切替ボタン
        Dim hwnd As Integer = CreateWindowEx(0, EDITOR_CLASS, "無題", &H10CF0000, 0, 0, 640, 480, 0, 0, 0, 0)
        CreateWindowEx(0, "Button", "プレビュー", &H50000000, 0, 0, 80, 24, hwnd, 1, 0, 0)
        CreateWindowEx(0, "Button", "レイアウト編集", &H50000000, 80, 0, 80, 24, hwnd, 2, 0, 0)

        '呼び出し前にエディタが書く値
        Registry.SetValue("HKEY_CURRENT_USER\Software\Hidemaruo\Valtebex\Conf", "StartHPT", strHPT)
        Dim strConf As String = "HKEY_CURRENT_USER\Software\Evdeza\Valtebex\Conf"
        Registry.SetValue(strConf, "HDC", CreateDC("WINSPOOL", "Printer", Nothing, 0))
        Registry.SetValue(strConf, "PrintPage", CInt(strPages(0)))
        Registry.SetValue(strConf, "StartPage", CInt(strPages(1)))
        Registry.SetValue(strConf, "EndPage", CInt(strPages(2)))

        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")   '日本語版Windows上のエディタのカルチャ(コードページ932)
        Dim objMain As Object = CreateObject("valtebex.MainCls")
        Dim objRet As Object = Nothing
        Select Case LCase(colArgs(0))
            Case "preview" : objRet = objMain.ShowPreview(hwnd)
            Case "edit" : objRet = objMain.ShowEdit(hwnd)
            Case "about" : objRet = objMain.About(hwnd)
            Case "setup" : objRet = objMain.ShowSetup(hwnd)
            Case "checkversion" : objRet = objMain.CheckVersion(hwnd)
            Case "version" : objRet = objMain.Version
            Case "dialog"
                If colArgs.Count > 1 Then hwnd = CreateWindowEx(0, colArgs(1), "", &H10CF0000, 0, 0, 320, 240, 0, 0, 0, 0)
                objRet = objMain.ShowDialog(hwnd)
            Case "pageorder"
                If colArgs.Count > 4 Then
                    objRet = objMain.SetCustomPageOrderParam(CLng(colArgs(1)), CLng(colArgs(2)), CLng(colArgs(3)), CBool(colArgs(4)))
                Else
                    objRet = objMain.SetCustomPageOrderParam(CLng(colArgs(1)))
                End If
            Case Else
                Console.WriteLine("unknown member: " & colArgs(0))
                Return
        End Select
        Console.WriteLine(colArgs(0) & "=" & CStr(objRet))
        Console.WriteLine("ErrorMessage=" & objMain.ErrorMessage)
    End Sub
End Module
