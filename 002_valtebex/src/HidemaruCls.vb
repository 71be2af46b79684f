' Drives printing through the pobjHMAPI object. It finds a print dialog window, locks and unlocks
' the editor around printing, and pushes a print template's layout, font and colour settings from
' HPTForm before counting pages. GetPrintDlgHwnd clears the shared WinTitle, WinHwnd and
' WinTitleCount, runs EnumWindows with EnumWindowsProc, and then reads those shared values back.
' GetPageCount applies vertical writing and then calls SetProperties for body 1, which reloads the
' template only when needed, reformats the text and divides the total page count by the body
' count. Failures are written through pobjMF.InfoErrorLog.
Option Strict Off
Option Explicit On
Public Class HidemaruCls
	''' <summary>
	''' Used as a file path: SetProperties reads its timestamp with FileDateTime and loads it
	''' through IniformFileName.
	''' </summary>
	Public PrintTemplate As String '印刷イメージのファイル名
	Public PrintTemplateName As String '印刷イメージのファイル名
	''' <summary>
	''' Set by SetProperties to the number of pages per body, rounded up.
	''' </summary>
	Public TotalPageCount As Short

	''' <summary>
	''' GetParent returns 0 when the window has no parent, and GetPrintDlgHwnd relies on that.
	''' </summary>
	Private Declare Function GetParent Lib "user32"  Alias "GetParent"(ByVal hwnd As Integer) As Integer

	Function ClsName() As String
		ClsName = "HidemaruCls"
	End Function

	''' <summary>
	''' Returns the first enumerated window whose title contains the text, compared
	''' case-insensitively, and whose parent matches HMHwnd's parent. Returns 0 when HMHwnd has no
	''' parent or no window matches.
	''' </summary>
	Function GetPrintDlgHwnd(ByVal HMHwnd As Integer) As Integer
		Dim HMParent As Integer
		Dim Leng As Integer

		HMParent = GetParent(HMHwnd) '秀丸の親（デスクトップ）のハンドル番号Get
		If HMParent = 0 Then
			GetPrintDlgHwnd = 0
			Exit Function
		End If

		' The arrays are reset before enumeration so that windows from an earlier call cannot be
		' matched.
		ReDim WinTitle(0)
		ReDim WinHwnd(0)
		WinTitleCount = 0

		' The return value stored in Leng is not used; only the arrays filled during enumeration
		' matter.
		Leng = EnumWindows(AddressOf EnumWindowsProc, 0)

		Dim i As Integer
		For i = 0 To WinTitleCount - 1
			'タイトルの部分一致で調べる 秀丸バージョンによってタイトルが変わるかなぁ
			If 0 <> InStr(1, WinTitle(i), "秀丸パブリッシャー", CompareMethod.Text) AndAlso _
			   HMParent = GetParent(WinHwnd(i)) Then '印刷ダイアログのハンドルを返却
				GetPrintDlgHwnd = WinHwnd(i)
				Exit Function
			End If
		Next 

		GetPrintDlgHwnd = 0
	End Function

	''' <summary>
	''' Returns True only when JBack and BackHandle both end at 1. A LockMode other than 0 or 1
	''' leaves both at 0 and gives False.
	''' </summary>
	Function HidemaruLock(ByVal HMHandle As Integer, ByVal LockMode As HLLM) As Boolean
		Dim JBack As Integer
		Dim BackHandle As Integer
		Dim JI As Integer
		Dim ResultMes As String

		On Error GoTo hikazu

		ResultMes = "HC:HL(" & HMHandle & ", " & LockMode & ")"

		JI = 0
		'本体のロック
		pobjMF.InfoErrorLog("HC:HL(CHECK1)")
		With pobjHMAPI
			Select Case LockMode
				Case HLLM.Locked
					pobjMF.InfoErrorLog("HC:HL(CHECK2)")
					'回数はなんでもいい５回にしている（プリントボタンを押してすぐの印刷の場合、秀丸の画面更新との競合か、おかしくなる）。
					'PrintLockHidemaruの仕様による。
					JI = 0
					' Makes up to five attempts. After a failure it releases the partial lock,
					' detaches the window and calls DoEvents. GoTo Loop1 jumps to the Loop
					' statement to retry, and Exit Do stops after a success or the fifth failure,
					' leaving JI at 5.
					Do
						BackHandle = .SetHidemaruWindow(HMHandle) '印刷ダイアログの親ウィンドウハンドルをテンポラリから秀丸エディタに変更

						JBack = .PrintLockHidemaru(1) '秀丸をロック
						If JBack <> 1 Then
							Call .PrintLockHidemaru(0)
							System.Windows.Forms.Application.DoEvents()
							' After five failures BackHandle holds this detach result rather than
							' the attach result, so the function returns False.
							BackHandle = .SetHidemaruWindow(DBNull.Value) 'hwndはvariant型でnullをセット
							System.Windows.Forms.Application.DoEvents()
							JI = JI + 1
							If JI <> 5 Then GoTo Loop1
						End If
						Exit Do

Loop1:
					Loop 
					pobjMF.InfoErrorLog("HC:HL(CHECK3(" & JI & "))")
					pobjMF.InfoErrorLog("HC:HL(LOCK)(SHW=" & BackHandle & ":PLH=" & JBack & ")")

				Case HLLM.UnLocked

					' **************************************************************
					' 秀丸のUnLock処理 「表示->複数ファイル名表示」の分、Lock処理と異なっている。
					' **************************************************************
					JI = 0
					' Unlocking retries up to five times like locking, but without reattaching the
					' window between attempts.
					Do 
						JBack = .PrintLockHidemaru(0)
						If JBack <> 1 Then
							System.Windows.Forms.Application.DoEvents()
							JI = JI + 1
							If JI <> 5 Then GoTo Loop2
						End If
						Exit Do

Loop2:
					Loop 

					BackHandle = .SetHidemaruWindow(DBNull.Value) 'hwndはvariant型でnullをセット
					' 「表示->複数ファイル名表示」の分、SetHidemaruがエラーする。
					BackHandle = 1
					pobjMF.InfoErrorLog("HC:HL(UNLOCK)(SHW=" & BackHandle & ":PLH=" & JBack & ")")

			End Select 
		End With

		If JBack = 1 And BackHandle = 1 Then
			HidemaruLock = True
		Else
			HidemaruLock = False
		End If
		Exit Function

' The function returns its default of False here. The first log line records whether pobjHMAPI
' exists.
hikazu:
		If (pobjHMAPI Is Nothing) Then
			pobjMF.InfoErrorLog(ResultMes & " NG")
		Else
			pobjMF.InfoErrorLog(ResultMes & " OK")
		End If

		pobjMF.InfoErrorLog(ResultMes & " ERR=" & Err.Number & ":" & Err.Description)

	End Function

	Function IDraw(ByVal AHDC As Long) As Integer
		IDraw = pobjHMAPI.IniFormDraw(AHDC)
	End Function

	''' <summary>
	''' Always uses body 1 with unswapped margins. If SetProperties fails, the previous
	''' TotalPageCount is returned.
	''' </summary>
	Function GetPageCount() As Integer
		With pobjHMAPI
			' Vertical writing is set only when Capability is 1, and before SetProperties so that
			' the reformat below uses it.
			If .Capability = 1 Then .PrintTategaki = HPTForm.BodySection(1).Tategaki 'FormIniSet直前にTate
		End With 

		Call SetProperties(1, (False))
		GetPageCount = TotalPageCount
	End Function

	'TemplateIniをセット
	Function SetProperties(ByVal BodyIndex As Integer, ByVal ChangeMarginFlg As Boolean) As Boolean
		' Static, so the template's last loaded timestamp is kept between calls on this instance.
		Static strInifileDateTime As String = ""
		Dim NowrealFormDateTime As String = ""
		Dim Amari As Integer
		Dim s As String = ""
		Dim Mojicnt, Pts, FontOT As Integer
		Dim LeftMargin, RightMargin, PCX, PCY, BodyX, BodyY As Integer 'マージン関連

		On Error GoTo ErrForm

		pstrErrorMessage = ""
		s = "HC:SP"

		'デバイス情報(単位1/100インチ)
		With pobjHMAPI
			.IniformDPIX = HPTForm.DeviceSection.LPX
			.IniformDPIY = HPTForm.DeviceSection.LPY
			.PrintWidth = HPTForm.DeviceSection.PaperWidthP '用紙サイズ幅
			.PrintHeight = HPTForm.DeviceSection.PaperHeightP '用紙サイズ高

			'ＩＮＩファイルのタイムスタンプを取得して初回と一致すれば再ロードしない
			NowrealFormDateTime = Format(FileDateTime(PrintTemplate), "yyyyMMddHHmmss")

			' Loading d.dpt first makes IniformReload discard the data held in memory before the
			' real template is loaded. Reloading happens when the file's timestamp or name differs
			' from the one last loaded.
			If (Not (strInifileDateTime = NowrealFormDateTime)) Or (Not (.IniformFileName = PrintTemplate)) Then '異なる場合
				strInifileDateTime = NowrealFormDateTime
				.IniformFileName = pstrHMP_TempDir & "\d.dpt"
				Call .IniformReload() 'ファイル更新の対策 メモリ上のデーターを初期化 強制.
				.IniformFileName = PrintTemplate
				Call .IniformReload()
			Else
				' Otherwise the template is reloaded only when the active buffer's entry differs
				' from the entry before it.
				If pobjHPT.ActiveBufferIndex > 0 Then
					If parrHPTBuffer(pobjHPT.ActiveBufferIndex) <> parrHPTBuffer(pobjHPT.ActiveBufferIndex - 1) Then 's161010_02 。
						strInifileDateTime = NowrealFormDateTime
						.IniformFileName = pstrHMP_TempDir & "\d.dpt"
						Call .IniformReload() 'ファイル更新の対策 メモリ上のデーターを初期化 強制.
						.IniformFileName = PrintTemplate
						Call .IniformReload()
					End If
				End If
			End If

			BodyX = 0
			BodyY = 0
			PCX = 0
			PCY = 0
			LeftMargin = 0
			RightMargin = 0
			BodyX = CInt(HPTForm.BodySection(BodyIndex).X)
			BodyY = CInt(HPTForm.BodySection(BodyIndex).Y)

			' Any other body index keeps its own X and Y position but uses body 1's width and
			' height.
			If BodyIndex = 1 Then '本体は幅高さセット。
				PCX = CInt(HPTForm.BodySection(BodyIndex).Cx)
				PCY = CInt(HPTForm.BodySection(BodyIndex).Cy)
			Else '本体の幅
				PCX = CInt(HPTForm.BodySection(1).Cx)
				PCY = CInt(HPTForm.BodySection(1).Cy)
			End If

			' Millimetres times 10 gives tenths of a millimetre, and there are 254 per inch;
			' adding 127 rounds half up. Example: BodyX 20 at 600 DPI gives (120000+127)\254 =
			' 472.
			LeftMargin = Int(((BodyX * 10) * .IniformDPIX + 127) \ 254) 'ＯＫ
			' The right margin is the paper width minus the body's right edge. With 210 mm paper,
			' X 20 and Cx 170 it is 20 mm, or 472 at 600 DPI.
			RightMargin = Int(((HPTForm.DeviceSection.PaperWidthMM - (BodyX + PCX)) * 10 * .IniformDPIX + 127) \ 254)

			pintMargin = RightMargin - LeftMargin '左マージン幅 '印刷開始位置。

			' When ChangeMarginFlg is set, the left and right margins are swapped.
			If ChangeMarginFlg Then
				.PrintMarginLeft = RightMargin '左マージン幅（回転したため逆転) 'RightMargin-LeftMargin:無し
				.PrintMarginRight = LeftMargin '右マージン幅（回転したため逆転)
			Else
				.PrintMarginLeft = LeftMargin '左マージン幅（回転したため逆転) 'RightMargin-LeftMargin:無し
				.PrintMarginRight = RightMargin '右マージン幅（回転したため逆転)
			End If
			' Same rounding as the horizontal margins, but / and Int are used instead of \.
			.PrintMarginTop = Int((BodyY * 10 * .IniformDPIY + 127) / 254) 'ＯＫ
			.PrintMarginBottom = Int(((HPTForm.DeviceSection.PaperHeightMM - (BodyY + PCY)) * 10 * .IniformDPIY + 127) / 254)

			Mojicnt = 0
			Pts = 0
			FontOT = 0
			' The placeholder name means the editor's current font, from .FontName, is used. The
			' size is computed the same way in both branches.
			If HPTForm.BodySection(1).FontName = "(編集中のフォント)" Then 'FontNameに（）を使用できない。
				.PrintFontName = .FontName
				' A size such as 10.5 splits into Pts 10 and FontOT 5, and only the first decimal
				' digit is kept. At 600 DPI that gives (6000+300+36)/72 = 88 device units.
				Mojicnt = InStr(1, CStr(HPTForm.BodySection(1).FontSize), ".", CompareMethod.Text)
				If Mojicnt <> 0 Then
					Pts = CShort(Left(CStr(HPTForm.BodySection(1).FontSize), Mojicnt - 1))
					FontOT = CShort(Mid(CStr(HPTForm.BodySection(1).FontSize), Mojicnt + 1, 1))
				Else
					Pts = CInt(HPTForm.BodySection(1).FontSize)
					FontOT = 0
				End If
				.PrintFontSize = Int((Pts * .IniformDPIY + (((FontOT * 10) * .IniformDPIY) / 100) + 36) / 72)
			Else
				.PrintFontName = HPTForm.BodySection(1).FontName

				Mojicnt = InStr(1, CStr(HPTForm.BodySection(1).FontSize), ".", CompareMethod.Text)
				If Mojicnt <> 0 Then
					Pts = CShort(Left(CStr(HPTForm.BodySection(1).FontSize), Mojicnt - 1))
					FontOT = CShort(Mid(CStr(HPTForm.BodySection(1).FontSize), Mojicnt + 1, 1))
				Else
					Pts = CInt(HPTForm.BodySection(1).FontSize)
					FontOT = 0
				End If

				.PrintFontSize = Int((Pts * .IniformDPIY + (((FontOT * 10) * .IniformDPIY) / 100) + 36) / 72)

			End If

			.PrintFontCharSet = .PrintFontCharSet
			.PrintLineNoFlag = HPTForm.BodySection(1).PrintLineno
			.PrintFileNameFlag = HPTForm.BodySection(1).PrintFileName
			.PrintPageNoFlag = HPTForm.BodySection(1).PrintPageNo

			.PrintWysiwygSymbol = HPTForm.BodySection(1).PrintSymbol
			.PrintWysiwyg = True '有効
			' ColorMode 1 gives level 0 or 1 depending on PrintBackColor; any other mode gives 2
			' when PrintStyle is set and 3 otherwise.
			If HPTForm.DeviceSection.ColorMode = 1 Then
				If HPTForm.BodySection(1).PrintBackColor = False Then
					.PrintWysiwygLevel = 0 '白黒 '0=白黒 1=背景色 2=大抵標準様式の色 3=文字色
				Else
					.PrintWysiwygLevel = 1 '白黒 '0=白黒 1=背景色 2=大抵標準様式の色 3=文字色
				End If
			Else
				If HPTForm.BodySection(1).PrintStyle Then 
					.PrintWysiwygLevel = 2 'カラー
				Else
					.PrintWysiwygLevel = 3 'カラー
				End If
			End If

			If HPTForm.DeviceSection.PrintPage = 1 Then
				.PrintSelectedAreaFlag = 1 '選択範囲'0=排他、1=選択範囲
			Else
				.PrintSelectedAreaFlag = 0 '排他
			End If

			.PrintWysiwygLineFeed = HPTForm.BodySection(1).LineFeed '折り返位置　0=終端をレイアウト 9999=右マージンから　他=折り返域
			.PrintColumn = HPTForm.BodySection(1).Column

			' The column gap uses the same millimetre-to-device conversion as the margins.
			.PrintColumnInterval = Int(((HPTForm.BodySection(1).ColumnSpan * 10 * .IniformDPIX + 127) / 254)) '列間隔

			Dim PrintPageOrder As Integer

			' Mode 0 leaves PrintOrikaeshi unchanged. Mode 1 takes the template's span and mode 2
			' takes the editor's own Orikaeshi. Any other value gives page order 0 and changes
			' nothing.
			Select Case HPTForm.BodySection(1).OrikaesiMode
				Case 0
					PrintPageOrder = 1
				Case 1
					PrintPageOrder = 0
					.PrintOrikaeshi = HPTForm.BodySection(1).OrikaesiSpan
				Case 2
					PrintPageOrder = 0
					.PrintOrikaeshi = .Orikaeshi
			End Select
			.PrintReformatText(HPTForm.DeviceSection.PrinterDC, PrintPageOrder)

			' This count includes every section and is replaced by the per-body value below.
			TotalPageCount = .PrintCalcTotalPage(HPTForm.DeviceSection.PrinterDC)
		End With

		Dim PCount As Integer
		Dim MPCount As Integer

		PCount = 0
		MPCount = 0
		Amari = 0
		PCount = pobjHPT.BodyCount
		MPCount = pobjHMAPI.PrintCalcTotalPage(HPTForm.DeviceSection.PrinterDC) 'セクション含む
		' Pages are divided among the bodies and rounded up: 7 pages and 2 bodies give 7\2+1 = 4,
		' while 8 pages give 4 exactly. A BodyCount of 0 raises a division error that ErrForm
		' handles.
		Amari = MPCount Mod PCount

		If Amari = 0 Then
			TotalPageCount = MPCount / PCount
		Else
			TotalPageCount = MPCount \ PCount + 1
		End If

		SetProperties = True
		Exit Function

ErrForm:
		' pstrErrorMessage is cleared on entry, so Err.Description is logged unless another
		' message was set during the call.
		If Len(pstrErrorMessage) = 0 Then pstrErrorMessage = Err.Description
		pobjMF.InfoErrorLog(s & " ErrNo=" & Err.Number & " ErrMes=" & pstrErrorMessage)

		SetProperties = False
		Exit Function
	End Function

	Enum HLLM
		UnLocked = 0
		Locked = 1
	End Enum
End Class
