' Renders pages into an enhanced metafile on disk and plays that file back onto a panel for
' preview, using the GDI32 functions declared here. CreatePaper builds the metafile at
' TempFileName against the printer's device context. It has the external drawing objects draw body
' pages and then form output into it, and leaves the file hidden on disk once the handle is
' released. LoadPaper opens a named metafile and stretches it over a panel, calling CreatePaper
' first when the file is missing. Both report failure through the shared pstrErrorMessage and the
' pobjMF error log and return False.
Imports System.Runtime.InteropServices

Public Class PrinterCls

    ''' <summary>
    ''' Handles are declared as Integer, so device context and metafile handles travel as 32-bit
    ''' values; the bounding rectangle passed here is in 0.01 mm units.
    ''' </summary>
    Private Declare Function CreateEnhMetaFile Lib "GDI32" Alias "CreateEnhMetaFileW" ( _
    ByVal hDCRef As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpFileName As String, _
    ByRef lpRect As RECT, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpDescription As String) As Integer
    Private Declare Function CloseEnhMetaFile Lib "GDI32" ( _
    ByVal hDC As Integer) As Integer
    Private Declare Function DeleteEnhMetaFile Lib "GDI32" ( _
    ByVal hemf As Integer) As Integer

    Private Declare Function PlayEnhMetaFile Lib "GDI32" ( _
    ByVal hDC As Integer, ByVal hemf As Integer, _
    ByRef lpRect As RECT) As Integer
    Private Declare Function GetEnhMetaFileHeader Lib "GDI32" ( _
    ByVal hemf As Integer, ByVal cbBuffer As Integer, _
    ByRef lpemh As ENHMETAHEADER) As Integer

    Private Declare Function GetEnhMetaFile Lib "GDI32" Alias "GetEnhMetaFileW" ( _
    <MarshalAs(UnmanagedType.LPWStr)> ByVal MetaFileName As String) As Integer

    'constants for mapping mode
    Private Const MM_TEXT As Short = 1
    Private Const MM_HIMETRIC As Short = 3
    Private Const MM_TWIPS As Short = 6
    Private Const MM_ISOTROPIC As Short = 7
    ''' <summary>
    ''' The mapping mode that CreatePaper sets with SetMapMode.
    ''' </summary>
    Private Const MM_ANISOTROPIC As Short = 8

    Private Declare Function SetMapMode Lib "GDI32" (ByVal hDC As Integer, ByVal nMapMode As Integer) As Integer
    ''' <summary>
    ''' The origin and extent setters take the old value ByRef as Long, and callers pass 0 or
    ''' Nothing, so whatever GDI writes back is discarded.
    ''' </summary>
    Private Declare Function SetViewportExtEx Lib "GDI32" (ByVal hDC As Integer, ByVal nX As Integer, ByVal nY As Integer, ByRef lpSize As Long) As Integer
    Private Declare Function SetViewportOrgEx Lib "GDI32" (ByVal hDC As Integer, ByVal nX As Integer, ByVal nY As Integer, ByRef lpPoint As Long) As Integer
    Private Declare Function SetWindowOrgEx Lib "GDI32" (ByVal hDC As Integer, ByVal nX As Integer, ByVal nY As Integer, ByRef lpPoint As Long) As Integer
    Private Declare Function SetWindowExtEx Lib "GDI32" (ByVal hDC As Integer, ByVal nX As Integer, ByVal nY As Integer, ByRef lpSize As Long) As Integer
    Private Declare Function Ellipse Lib "gdi32" (ByVal hDC As Integer, ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer) As Integer

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Plays the metafile FileName onto a panel, stretched to the panel's current size, and returns
    ''' True only when playback was reached; a False RMode or a control that is not a Panel returns
    ''' False without logging.
    ''' </summary>
    Public Function LoadPaper(ByVal ParentControl As System.Windows.Forms.Control, _
                                ByVal FileName As String, _
                                Optional ByRef RMode As Boolean = False) As Boolean
        On Error GoTo ErrorHandle1
        Dim OldHDC As Integer
        Dim CancelReturn As Integer
        Dim EMFHandle As Integer
        Dim pnl As Panel
        Dim redr As RECT
        Dim ProcName As String = ""
        Dim intPageNo As Integer = 0

        OldHDC = 0
        EMFHandle = 0
        CancelReturn = 0

        If RMode = False Then
            Return False
        End If
        ProcName = "PC:LP(, " & FileName & ")"

        pstrErrorMessage = ""
        pstrErrorMessage = "未知のエラーが発生しました。"

        If (TypeOf ParentControl Is System.Windows.Forms.Panel) Then
            '一時ファイルが無ければ作成（現状では呼ばれた時タブが追加された時のワークファイルは作成されない）
            pstrErrorMessage = "一時ファイルが何らかの原因で削除されました。"
            ' A missing file is rebuilt for the page number shown in the preview toolbar's
            ' TB_PAGENO item. CreatePaper writes to TempFileName, so this recovery passes the
            ' second check only when FileName is that same path.
            If pFileCls.CheckFile(FileName) = False Then
                intPageNo = CInt(pfrmPrevWin.ToolBar.Items.Item("TB_PAGENO").Text)
                Me.CreatePaper( _
                    HPTForm.DeviceSection.PaperWidthMM, _
                    HPTForm.DeviceSection.PaperHeightMM, _
                    intPageNo)
                If pFileCls.CheckFile(FileName) = False Then
                    ' Err.Number is 0 on this jump, so the log shows the preset message with
                    ' ErrNo=0.
                    GoTo ErrorHandle1
                End If
            End If
            ' Cleared so that any runtime error from here on is logged with Err.Description
            ' instead of the missing-file message.
            pstrErrorMessage = ""
            pnl = ParentControl

            With pnl
                EMFHandle = GetEnhMetaFile(FileName)
                ' The local EMFHandle shadows the field, hence Me; the field keeps this number
                ' after DeleteEnhMetaFile below, when it no longer names a live handle.
                Me.EMFHandle = EMFHandle
                ' The destination rectangle is the panel's size in pixels, so a 210 by 297 mm page
                ' shown in a 400 by 566 panel is scaled to fill it.
                With redr
                    .Top = 0
                    .Left = 0
                    .Right = pnl.Width
                    .Bottom = pnl.Height
                End With
                OldHDC = GetDC(pnl.Handle.ToInt32)
                PlayEnhMetaFile(OldHDC, EMFHandle, redr)
                ' The window DC from GetDC is released with the same window handle, and the
                ' metafile handle is deleted; the file itself stays on disk for the next call.
                CancelReturn = CancelDC(OldHDC)
                ReleaseDC(pnl.Handle.ToInt32, OldHDC)
                CancelReturn = DeleteEnhMetaFile(EMFHandle)
                Return True
            End With

        Else
            Exit Function
        End If


' Reached by a runtime error or the missing-file jump; pstrErrorMessage is emptied after logging
' so the next call starts clean.
ErrorHandle1:
        If Len(pstrErrorMessage) = 0 Then
            pstrErrorMessage = Err.Description
        End If
        pobjMF.InfoErrorLog(ProcName & " ErrNo=" & Err.Number & " ErrMes=" & pstrErrorMessage)
        pstrErrorMessage = ""
        Return False
    End Function

    ''' <summary>
    ''' Fields follow the Win32 ENHMETAHEADER layout in order, since GetEnhMetaFileHeader fills it
    ''' by position.
    ''' </summary>
    Private Structure ENHMETAHEADER
        Dim iType As Integer     ' Record type EMR_HEADER (Ignore)
        Dim nSize As Integer     ' Record size in bytes (Ignore)
        Dim rclBounds As RECTL    ' Inclusive rectangle (Ignore)
        Dim rclFrame As RECTL    ' Rectangle in 0.01 mm (Ignore)
        Dim dSignature As Integer     ' format signature must be 1 "ENHMETA_SIGNATURE" 
        Dim nVersion As Integer     ' must be 0x010000 (Ignore)
        Dim nBytes As Integer     ' Size of the metafile (Ignore)
        Dim nRecords As Integer     ' Number of records in the metafile (Ignore)
        Dim nHandles As Short     ' Number of handles in the handle table 
        Dim sReserved As Short     ' reserve(must be 0) (Ignore)
        ''' <summary>
        ''' Length of the metafile's description string in characters, zero when there is none.
        ''' </summary>
        Dim nDescription As Integer
        Dim offDescription As Integer     ' Offset to the metafile description record.
        Dim nPalEntries As Integer     ' Number of entries in the metafile palette.
        Dim szlDevice As SIZEL  ' Size of the reference device in Pixels.
        Dim szlMillimeters As SIZEL  ' Size of the reference device in Millimeters.
        Dim cbPixelFormat As Integer     ' (Ignore)
        Dim offPixelFormat As Integer     ' (Ignore)
    End Structure

    ''' <summary>
    ''' Used both for pixel bounds in PlayEnhMetaFile and for 0.01 mm bounds in CreateEnhMetaFile.
    ''' </summary>
    Private Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure

    Private Structure RECTL
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure

    Private Structure SIZEL
        Dim Cx As Integer
        Dim Cy As Integer
    End Structure

    ''' <summary>
    ''' CreatePaper deletes, rewrites and hides this path on every call.
    ''' </summary>
    Public TempFileName As String
    Public EMFHandle As Integer

    ''' <summary>
    ''' Width and Height are in millimetres and become the metafile frame in 0.01 mm. PageNo selects
    ''' which sheet is drawn, counted together with OffsetPageIndex and the number of bodies.
    ''' Returns True when the metafile was closed normally, including the case where no page order
    ''' was available.
    ''' </summary>
    Public Function CreatePaper(ByVal Width As Integer, ByVal Height As Integer, ByVal PageNo As Integer) As Boolean
        On Error GoTo ErrorHandle

        Dim hDC As Double
        Dim Counter As Integer
        Dim CancelReturn As Integer
        Dim PaperHeightP As Integer
        Dim PaperWidthP As Integer
        Dim BodyIndex As Integer
        Dim redr As RECT
        Dim ProcName As String

        Dim hDCRef As Integer

        Dim rptno As Integer
        Dim HPTSpecial As Boolean

        Dim HMWork() As Integer

        ' Resets the shared printer object's handle before any drawing, so a failed build leaves
        ' no number from an earlier page.
        pobjPRINTER.EMFHandle = 0

        ProcName = "PC:CP(" & Width & ", " & Height & ", " & PageNo & ")"

        pstrErrorMessage = ""

        ' The printer DC is the reference device, so the metafile is recorded at the printer's
        ' resolution.
        hDCRef = HPTForm.DeviceSection.PrinterDC

        PaperHeightP = HPTForm.DeviceSection.PaperHeightP
        PaperWidthP = HPTForm.DeviceSection.PaperWidthP
        With redr
            .Left = 0
            .Top = 0
            ' For example, 210 by 297 mm becomes a 21000 by 29700 frame.
            .Right = Width * 100
            .Bottom = Height * 100
        End With

        ' The old file is removed quietly first so CreateEnhMetaFile writes a fresh file.
        pobjMF.FileDelete(TempFileName, MyFunction.FILEDELETEMODE.NoMessage)
        ' The anisotropic mapping set below gives window and viewport the same PaperWidthP by
        ' PaperHeightP extents at origin 0, so one logical unit equals one printer pixel.
        hDC = CreateEnhMetaFile(hDCRef, TempFileName, redr, "")
        '=============================
        SetMapMode(hDC, MM_ANISOTROPIC)
        SetViewportOrgEx(hDC, 0, 0, 0)
        SetViewportExtEx(hDC, PaperWidthP - 0, PaperHeightP - 0, Nothing)
        SetWindowOrgEx(hDC, 0, 0, 0)
        SetWindowExtEx(hDC, PaperWidthP - 0, PaperHeightP - 0, Nothing)
        '=============================

        rptno = 0
        BodyIndex = 0
        Counter = 0
        HPTSpecial = False

        ' Number of bodies printed on one sheet; with 0 the standard loop draws nothing.
        rptno = pobjHPT.BodyCount

        '１：標準印刷
        '２：１枚割り付け印刷（用紙解像度をリセットする）（CalcMode --> ReSize）
        '３：１枚割り付け印刷（ズーム縮小印刷）
        '４：１枚割り付け印刷（ポスター印刷）
        If HPTForm.DeviceSection.PrintMode = 0 Then
        ElseIf HPTForm.DeviceSection.PrintMode = 1 _
                Or HPTForm.DeviceSection.PrintMode = 2 Then
            ' Modes 1 and 2 draw two pages chosen by pclsBook; mode 0 and every other value fall
            ' through to the per-body loop.
            GoTo DrawPNo
        End If

        For BodyIndex = 1 To rptno
            ' Equals (PageNo - 1 + OffsetPageIndex) * rptno + BodyIndex; PageNo 3, two bodies and
            ' offset 0 give pages 5 and 6.
            Counter = PageNo * rptno + BodyIndex - rptno + HPTForm.DeviceSection.OffsetPageIndex * rptno
            pobjHMAPI.PrintPage = Counter

            ' Even sheets in preview with margin reversal switched on get the special layout flag.
            If HPTForm.DeviceSection.ReverseMarginEvenPage = True And _
                        0 = (PageNo Mod 2) And _
                        pintPrevShowMode = PSM.SHOWMODE_PREV Then
                HPTSpecial = True
            Else
                HPTSpecial = False
            End If

            If pobjHMAPI.Capability = 1 Then
                pobjHMAPI.PrintTategaki = HPTForm.BodySection(1).Tategaki
            End If

            ' Drawing properties are set per body before each PrintDraw, so the body index must
            ' match the page number just assigned.
            Call pobjHM.SetProperties(BodyIndex, HPTSpecial)
            If rptno > 1 Then
                pobjHMAPI.PrintRealPage = 0
                pobjHMAPI.PrintRealTotalPage = 0
                If HPTForm.DeviceSection.RealPageFlg = True Then
                    ' This removes the offset from Counter, leaving (PageNo - 1) * rptno + BodyIndex.
                    pobjHMAPI.PrintRealPage = Counter - HPTForm.DeviceSection.OffsetPageIndex * rptno
                    pobjHMAPI.PrintRealTotalPage = HPTForm.DeviceSection.RealTotalPage * rptno
                End If
            Else
                pobjHMAPI.PrintRealPage = 0
                pobjHMAPI.PrintRealTotalPage = 0
                If HPTForm.DeviceSection.RealPageFlg = True Then
                    pobjHMAPI.PrintRealPage = PageNo
                    pobjHMAPI.PrintRealTotalPage = HPTForm.DeviceSection.RealTotalPage
                End If
            End If

            ' PrintDraw reports success as 1. On failure the metafile is closed and its handle
            ' freed here, and the message is set so the error handler does not close it again.
            If Not 1 = pobjHMAPI.PrintDraw(hDC) Then
                'Ｃ＃”１”を返す
                pstrErrorMessage = "HidemaruApiでPrintDrawが失敗しました。"
                CancelReturn = CloseEnhMetaFile(hDC)
                DeleteEnhMetaFile(CancelReturn)
                GoTo ErrorHandle
            End If
            '=============================
        Next
        '=============================基本データをもとに印刷される順番を調整する処理
        If rptno > 1 Then
            ' After the loop, PrintPage goes back to the sheet's first page for IniformDraw;
            ' PageNo 3 with two bodies and offset 0 gives 5, and the real page without offset is
            ' also 5.
            pobjHMAPI.PrintPage = PageNo * rptno + 1 - rptno + HPTForm.DeviceSection.OffsetPageIndex * rptno
            pobjHMAPI.PrintRealPage = 0
            pobjHMAPI.PrintRealTotalPage = 0
            If HPTForm.DeviceSection.RealPageFlg = True Then
                pobjHMAPI.PrintRealPage = PageNo * rptno + 1 - rptno
                pobjHMAPI.PrintRealTotalPage = HPTForm.DeviceSection.RealTotalPage * rptno
            End If
        Else
            ' With one body, PrintPage already holds PageNo + OffsetPageIndex from the loop, so
            ' only the real page values are reset.
            pobjHMAPI.PrintRealPage = 0
            pobjHMAPI.PrintRealTotalPage = 0
            If HPTForm.DeviceSection.RealPageFlg = True Then
                pobjHMAPI.PrintRealPage = PageNo
                pobjHMAPI.PrintRealTotalPage = HPTForm.DeviceSection.RealTotalPage
            End If
        End If

        If HPTForm.DeviceSection.ReverseMarginEvenPage = True And _
                0 = (PageNo Mod 2) And _
                pintPrevShowMode = PSM.SHOWMODE_PREV Then
            ' Only the viewport origin moves right by pintMargin, and the extent stays PaperWidthP wide;
            ' for example, margin 100 and PaperWidthP 4960 give origin 100 and extent 4960. The shift comes
            ' after every PrintDraw call, so only IniformDraw output is offset.
            Call SetViewPortScale(hDC, pintMargin, 0, PaperWidthP + pintMargin, PaperHeightP)
        End If
        '=============================

        If Not 1 = pobjHMAPI.IniformDraw(hDC) Then
            'Ｃ＃”１”を返す
            pstrErrorMessage = "HidemaruApiでIniformDrawが失敗しました。"
            CancelReturn = CloseEnhMetaFile(hDC)
            DeleteEnhMetaFile(CancelReturn)
            GoTo ErrorHandle
        End If

        ' Skips the two-page section so the standard path ends at PrintEnd.
        GoTo PrintEnd

DrawPNo:
        ' GetPageOrder fills elements 0 and 1 with the two page numbers placed on this sheet.
        ReDim HMWork(3 - 1)

        With pclsBook
            ' The page order is computed from the total page count at printer resolution together
            ' with the mode, open mode and cover settings, all of which are set before
            ' CalcPageOrder.
            .AllPageCount = pobjHMAPI.PrintCalcTotalPage(HPTForm.DeviceSection.PrinterDC)
            .CalcMode = HPTForm.DeviceSection.PrintMode
            .OpenMode = HPTForm.DeviceSection.OpenMode
            .Cover = HPTForm.DeviceSection.Cover
            ' If either CalcPageOrder or GetPageOrder returns False, nothing is drawn and PrintEnd
            ' still closes the metafile and returns True.
            If .CalcPageOrder() = True Then
                If .GetPageOrder(PageNo + HPTForm.DeviceSection.OffsetPageIndex, HMWork(0), HMWork(1)) = True Then
                    '印刷ページオーダー事前取得
                    For Counter = 1 To 1 + 1

                        '=============================
                        pobjHMAPI.PrintPage = HMWork(Counter - 1)

                        If HPTForm.DeviceSection.ReverseMarginEvenPage = True And _
                        0 = (PageNo Mod 2) And _
                        pintPrevShowMode = PSM.SHOWMODE_PREV Then
                            HPTSpecial = True
                        Else
                            HPTSpecial = False
                        End If
                        If pobjHMAPI.Capability = 1 Then
                            pobjHMAPI.PrintTategaki = HPTForm.BodySection(1).Tategaki
                        End If

                        ' Counter is 1 for the first page and 2 for the second, so each page uses
                        ' the properties of the matching body index.
                        Call pobjHM.SetProperties(Counter, HPTSpecial)

                        ' Both branches zero the real page values, so two-page output never prints
                        ' real page numbers.
                        If rptno > 1 Then
                            pobjHMAPI.PrintRealPage = 0
                            pobjHMAPI.PrintRealTotalPage = 0
                        Else
                            pobjHMAPI.PrintRealPage = 0
                            pobjHMAPI.PrintRealTotalPage = 0
                        End If
                        If Not 1 = pobjHMAPI.PrintDraw(hDC) Then
                            'Ｃ＃”１”を返す
                            pstrErrorMessage = "HidemaruApiでPrintDrawが失敗しました。"
                            CancelReturn = CloseEnhMetaFile(hDC)
                            DeleteEnhMetaFile(CancelReturn)
                            GoTo ErrorHandle
                        End If
                    Next

                    ' Addition binds tighter than &, so the sheet number is summed first; sheet 2,
                    ' offset 0 and pages 4 and 1 give "2,4,1".
                    pobjHMAPI.IniformCustomPage = _
                            PageNo + HPTForm.DeviceSection.OffsetPageIndex _
                            & "," & HMWork(0) _
                            & "," & HMWork(1)

                    If HPTForm.DeviceSection.ReverseMarginEvenPage = True And _
                        0 = (PageNo Mod 2) And _
                        pintPrevShowMode = PSM.SHOWMODE_PREV Then
                        Call SetViewPortScale(hDC, pintMargin, 0, PaperWidthP + pintMargin, PaperHeightP)
                    End If

                    If Not 1 = pobjHMAPI.IniformDraw(hDC) Then
                        'Ｃ＃”１”を返す
                        pstrErrorMessage = "HidemaruApiでIniformDrawが失敗しました。"
                        CancelReturn = CloseEnhMetaFile(hDC)
                        DeleteEnhMetaFile(CancelReturn)
                        GoTo ErrorHandle
                    End If
                End If
            End If
        End With


PrintEnd:
        ' Closing yields the metafile handle, which is then freed; the file at TempFileName
        ' remains for LoadPaper.
        CancelReturn = CloseEnhMetaFile(hDC)
        DeleteEnhMetaFile(CancelReturn)
        ' The finished file is hidden but stays readable by path.
        Call SetAttr(TempFileName, vbHidden)
        Return True

ErrorHandle:
        ' An empty message means a runtime error rather than a failed draw, so only here is the
        ' still-open metafile closed.
        If Len(pstrErrorMessage) = 0 Then
            pstrErrorMessage = Err.Description
            ' A runtime error left the metafile open; the failed draws above closed it already.
            DeleteEnhMetaFile(CloseEnhMetaFile(hDC))
        End If
        pobjMF.InfoErrorLog(ProcName & " ErrNo=" & Err.Number & " ErrMes=" & pstrErrorMessage)
        Return False
    End Function

    ''' <summary>
    ''' Moves the viewport origin to (X1, Y1) and sets its extent to the span up to (X2, Y2).
    ''' </summary>
    Private Sub SetViewPortScale(ByVal hDC As Double, _
                                    ByVal X1 As Integer, _
                                    ByVal Y1 As Integer, _
                                    ByVal X2 As Integer, _
                                    ByVal Y2 As Integer)

        'ドットの移動
        Call SetViewportOrgEx(hDC, X1, Y1, 0)
        'ドットの変換
        Call SetViewportExtEx(hDC, X2 - X1, Y2 - Y1, Nothing)

    End Sub

    ''' <summary>
    ''' Same computation as SetViewPortScale, applied to the window origin and extent.
    ''' </summary>
    Private Sub SetWindowScale(ByVal hDC As Double, _
                                    ByVal X1 As Integer, _
                                    ByVal Y1 As Integer, _
                                    ByVal X2 As Integer, _
                                    ByVal Y2 As Integer)

        'ドットの移動
        Call SetWindowOrgEx(hDC, X1, Y1, 0)
        'ドットの変換
        Call SetWindowExtEx(hDC, X2 - X1, Y2 - Y1, Nothing)

    End Sub


    ''' <summary>
    ''' A new PrintDocument starts on the system default printer, so this returns that printer's
    ''' name.
    ''' </summary>
    Public Function ActivePrinterName() As String
        ActivePrinterName = New System.Drawing.Printing.PrintDocument().PrinterSettings.PrinterName
    End Function

    ''' <summary>
    ''' Returns True when PrinterName is the default printer or exactly matches an installed
    ''' printer; otherwise it falls through with the default False.
    ''' </summary>
    Public Function SetPrinterObject(ByVal PrinterName As String) As Boolean


        Dim Counter As Integer
        Dim pdoc As New System.Drawing.Printing.PrintDocument
        If PrinterName = pdoc.PrinterSettings.PrinterName Then
            SetPrinterObject = True
        Else
            For Counter = 0 To System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
                If PrinterName = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Item(Counter) Then
                    pdoc.PrinterSettings.PrinterName = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Item(Counter)
                    SetPrinterObject = True
                    Exit For
                End If
            Next
        End If

    End Function

    Public Function GetStartHPT() As String
        ' RegTopKey and RegSection are shared state on pobjMF and must be set before RegistoryGet,
        ' which then reads StartHPT under HKEY_CURRENT_USER.
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
        pobjMF.RegSection = "Software\Hidemaruo\Valtebex\Conf"
        GetStartHPT = pobjMF.RegistoryGet("StartHPT", "")
    End Function

    ''' <summary>
    ''' An empty name or a file that is absent is ignored; a delete error is logged and not raised
    ''' to the caller.
    ''' </summary>
    Public Sub DeleteTempFile(ByVal FileName As String)
        On Error GoTo ErrorHandle
        If FileName = "" Then
            Exit Sub
        End If
        If My.Computer.FileSystem.FileExists(FileName) Then
            My.Computer.FileSystem.DeleteFile(FileName)
        End If
        Exit Sub
ErrorHandle:
        pobjMF.InfoErrorLog("PrinterCls:DeleteTempFile" & "(" & FileName & ")ERR=" & Err.Number & ":" & Err.Description)
    End Sub
End Class
