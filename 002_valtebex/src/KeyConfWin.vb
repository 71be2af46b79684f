' A dialog for editing five keyboard shortcuts (print, preview print, undo, redo and mode switch),
' each held as a key code plus a modifier mask. On load it lays out the controls, wires popup
' help, copies the shared pconfKey into the private mconfKey and shows each entry as text through
' ConvKeyCodeToText. Key presses in any of the five boxes go through KeyBox_KeyDown to
' Box_KeyDown, which changes only the private copy. OK writes that copy to the registry and then
' back into pconfKey. Cancel or any other close discards it, and every close clears
' pfrmKeyConfWin.
Option Strict Off
Option Explicit On
Public Class KeyConfWin
	Inherits System.Windows.Forms.Form
	
	'キーコンフィグデータ
	Private mconfKey As CONFIG
	''' <summary>
	''' Per action, a key code and a modifier mask. Both are -1 when Box_KeyDown has cleared the
	''' shortcut. Otherwise the mask is 0 to 7, using the mapping built in Box_KeyDown.
	''' </summary>
	Private Structure CONFIG
		'印刷
		Dim Print As Integer
		Dim PrintMask As Integer
		'プレビュー印刷
		Dim PrePrint As Integer
		Dim PrePrintMask As Integer
		'アンドゥ
		Dim Undo As Integer
		Dim UndoMask As Integer
		'リドゥ
		Dim Redo As Integer
		Dim RedoMask As Integer
		'モード切替
		Dim ChangeMode As Integer
		Dim ChangeModeMask As Integer
	End Structure
	
	Private Sub KeyConfWin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Runs however the dialog closes (OK, Cancel or the title-bar button), so the shared form
		' reference is always reset.
		pfrmKeyConfWin = Nothing
	End Sub
	
	Private Sub KeyConfWin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.AcceptButton = OkKey
		Me.CancelButton = CancelKey
		
		'キャプション
		Me.Text = "設定"
		
		' The "&" letters are label mnemonics: Alt plus the letter moves focus to the next control
		' in tab order, which should be the matching key box.
		Label1.Text = "印刷実行(&P):"
		Label2.Text = "プレビュー印刷実行(&R):"
		Label3.Text = "元に戻す実行(&Z):"
		Label4.Text = "やり直し実行(&Y):"
		Label5.Text = "モード切替実行(&C):"
		
		'Label
		pobjMF.ControlMove(KeyInfo, 12, 12, -1, -1)
		
		'印刷
		pobjMF.ControlMove(PrintKeyBox, Me.ClientSize.Width - (12 + PrintKeyBox.Width), KeyInfo.Top + KeyInfo.Height + 6, -1, -1)
		'プレビュー印刷
		pobjMF.ControlMove(PrePrintKeyBox, Me.ClientSize.Width - (12 + PrePrintKeyBox.Width), PrintKeyBox.Top + PrintKeyBox.Height + 6, -1, -1)
		'アンドゥ
		pobjMF.ControlMove(UndoKeyBox, Me.ClientSize.Width - (12 + UndoKeyBox.Width), PrePrintKeyBox.Top + PrePrintKeyBox.Height + 6, -1, -1)
		'リドゥ
		pobjMF.ControlMove(RedoKeyBox, Me.ClientSize.Width - (12 + RedoKeyBox.Width), UndoKeyBox.Top + UndoKeyBox.Height + 6, -1, -1)
		'モード切替
		pobjMF.ControlMove(ModeKeyBox, Me.ClientSize.Width - (12 + ModeKeyBox.Width), RedoKeyBox.Top + RedoKeyBox.Height + 6, -1, -1)
		
		'ラベル
		pobjMF.ControlMove(Label1, 12, PrintKeyBox.Top + ((PrintKeyBox.Height - Label1.Height) / 2), -1, -1)
		' Key boxes are right-aligned 12 px from the client edge and stacked below KeyInfo with 6
		' px gaps. Each label sits at x=12, vertically centred on its box. For a 19 px box and a
		' 12 px label the offset is (19-12)/2 = 3.5; Option Strict Off lets that Double pass to
		' ControlMove.
		pobjMF.ControlMove(Label2, 12, PrePrintKeyBox.Top + ((PrePrintKeyBox.Height - Label2.Height) / 2), -1, -1)
		pobjMF.ControlMove(Label3, 12, UndoKeyBox.Top + ((UndoKeyBox.Height - Label3.Height) / 2), -1, -1)
		pobjMF.ControlMove(Label4, 12, RedoKeyBox.Top + ((RedoKeyBox.Height - Label4.Height) / 2), -1, -1)
		pobjMF.ControlMove(Label5, 12, ModeKeyBox.Top + ((ModeKeyBox.Height - Label5.Height) / 2), -1, -1)
		
		'OKキャンセル
		pobjMF.ControlMove(CancelKey, Me.ClientSize.Width - (CancelKey.Width + 12), ModeKeyBox.Top + ModeKeyBox.Height + 6, -1, 21)
		' OK sits 6 px left of Cancel on the same row, below the last key box, and both buttons
		' are 21 px high.
		pobjMF.ControlMove(OkKey, CancelKey.Left - 6 - OkKey.Width, CancelKey.Top, -1, 21)
		
		'ヘルプ
		HPCtl.HelpNamespace = pstrHTMLHelpPath
		'個別のやつにポップアップヘルプを設定
		AddHandler PrintKeyBox.HelpRequested, AddressOf RequestPopupHelp
		' All five boxes share one handler, which looks up the strings registered with
		' SetHelpString just below.
		AddHandler PrePrintKeyBox.HelpRequested, AddressOf RequestPopupHelp
		AddHandler UndoKeyBox.HelpRequested, AddressOf RequestPopupHelp
		AddHandler RedoKeyBox.HelpRequested, AddressOf RequestPopupHelp
		AddHandler ModeKeyBox.HelpRequested, AddressOf RequestPopupHelp
		With HPCtl
			.SetHelpString(PrintKeyBox, "印刷実行用のショートカットキーを設定します。")
			.SetHelpString(PrePrintKeyBox, "プレビュー印刷実行用のショートカットキーを設定します。")
			.SetHelpString(UndoKeyBox, "アンドゥ用のショートカットキーを設定します。")
			.SetHelpString(RedoKeyBox, "リドゥ用のショートカットキーを設定します。")
			.SetHelpString(ModeKeyBox, "モード切替用のショートカットキーを設定します。")
		End With
		
		'メインのやつをコピー
		With pconfKey
			' Edits go to this field-by-field copy, so pconfKey stays unchanged unless OK is
			' pressed.
			mconfKey.Print = .Print
			mconfKey.PrintMask = .PrintMask
			mconfKey.PrePrint = .PrePrint
			mconfKey.PrePrintMask = .PrePrintMask
			mconfKey.Undo = .Undo
			mconfKey.UndoMask = .UndoMask
			mconfKey.Redo = .Redo
			mconfKey.RedoMask = .RedoMask
			mconfKey.ChangeMode = .ChangeMode
			mconfKey.ChangeModeMask = .ChangeModeMask
		End With
		
		'ページ設定
		PrintKeyBox.Text = pobjMF.ConvKeyCodeToText(mconfKey.Print, mconfKey.PrintMask)
		PrePrintKeyBox.Text = pobjMF.ConvKeyCodeToText(mconfKey.PrePrint, mconfKey.PrePrintMask)
		UndoKeyBox.Text = pobjMF.ConvKeyCodeToText(mconfKey.Undo, mconfKey.UndoMask)
		RedoKeyBox.Text = pobjMF.ConvKeyCodeToText(mconfKey.Redo, mconfKey.RedoMask)
		ModeKeyBox.Text = pobjMF.ConvKeyCodeToText(mconfKey.ChangeMode, mconfKey.ChangeModeMask)
		
	End Sub
	
	Private Sub RequestPopupHelp(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
		Dim strMes As String
		
		' Returns the text registered for this control. When it is empty, the event is left
		' unhandled and normal help processing continues.
		strMes = HPCtl.GetHelpString(CType(sender, System.Windows.Forms.Control))
		If strMes <> "" Then
			pobjMF.ShowPopupHelp(CType(sender, System.Windows.Forms.Control), strMes)

			hlpevent.Handled = True
		End If
	End Sub
	Private Sub CancelKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey.Click
		' Closes without copying mconfKey anywhere, so every edit made in the dialog is dropped.
		Me.Close()
	End Sub
	
	Private Sub Box_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		'キーが押されたときのイベント(共通ルーチン)
		'キーコードとシフト情報を構造体に移し
		'キーコードの名称に変換し、テキストに表示
		
		On Error GoTo Err_Box_KeyDown
		
		' Holds the modifier mask: Shift 1, Ctrl 2, Shift+Ctrl 3, Alt 4, Ctrl+Alt 5, Shift+Alt 6,
		' all three 7, none 0.
		Dim sftKey As Integer
		
		
		'Tab、Backは除く
		If TypeOf sender Is System.Windows.Forms.TextBox Then
			Dim objTB As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
			
			'無効キーは除く
			Select Case e.KeyCode
				
				' Any of these listed key codes clears this box's shortcut to -1/-1. Unlike
				' Back/Delete, it leaves the box's text and e.Handled as they were.
				Case 16, 17, 18, 19, 27, 28, 29, 32, 33, 34, 35, 36, 37, 38, 39, 40, 45, 144, 145, 226, 240, 242, 244
					' The target field is chosen by the control's Name string, so renaming a box
					' in the designer makes its presses change nothing.
					Select Case objTB.Name
						Case "PrintKeyBox" 'KEY_PRINT
							mconfKey.Print = - 1
							mconfKey.PrintMask = - 1
						Case "PrePrintKeyBox" 'KEY_PREPRINT
							mconfKey.PrePrint = - 1
							mconfKey.PrePrintMask = - 1
						Case "UndoKeyBox" 'KEY_UNDO
							mconfKey.Undo = - 1
							mconfKey.UndoMask = - 1
						Case "RedoKeyBox" 'KEY_REDO
							mconfKey.Redo = - 1
							mconfKey.RedoMask = - 1
						Case "ModeKeyBox" 'KEY_MODE
							mconfKey.ChangeMode = - 1
							mconfKey.ChangeModeMask = - 1
					End Select
					
					'BackSpace系
				Case System.Windows.Forms.Keys.Back, System.Windows.Forms.Keys.Delete
					' Back or Delete both clears the stored shortcut and empties the box.
					Select Case objTB.Name
						Case "PrintKeyBox" 'KEY_PRINT
							mconfKey.Print = - 1
							mconfKey.PrintMask = - 1
						Case "PrePrintKeyBox" 'KEY_PREPRINT
							mconfKey.PrePrint = - 1
							mconfKey.PrePrintMask = - 1
						Case "UndoKeyBox" 'KEY_UNDO
							mconfKey.Undo = - 1
							mconfKey.UndoMask = - 1
						Case "RedoKeyBox" 'KEY_REDO
							mconfKey.Redo = - 1
							mconfKey.RedoMask = - 1
						Case "ModeKeyBox" 'KEY_MODE
							mconfKey.ChangeMode = - 1
							mconfKey.ChangeModeMask = - 1
					End Select
					objTB.Text = ""
					
					
				Case Else
					sftKey = 0
					' The tests cover all eight Shift/Ctrl/Alt combinations. For example,
					' Ctrl+Alt+Z stores key 90 (Keys.Z) with mask 5.
					If e.Shift And Not e.Control And Not e.Alt Then
						sftKey = 1
					ElseIf Not e.Shift And e.Control And Not e.Alt Then 
						sftKey = 2
					ElseIf e.Shift And e.Control And Not e.Alt Then 
						sftKey = 3
					ElseIf Not e.Shift And Not e.Control And e.Alt Then 
						sftKey = 4
					ElseIf Not e.Shift And e.Control And e.Alt Then 
						sftKey = 5
					ElseIf e.Shift And Not e.Control And e.Alt Then 
						sftKey = 6
					ElseIf e.Shift And e.Control And e.Alt Then 
						sftKey = 7
					Else
						' Reached only when no modifier is held, so the key is stored with mask 0.
						sftKey = 0
					End If
					
					'キーコードとシフト情報セット
					Select Case objTB.Name
						Case "PrintKeyBox"
							mconfKey.Print = e.KeyCode
							mconfKey.PrintMask = sftKey
							
						Case "PrePrintKeyBox"
							mconfKey.PrePrint = e.KeyCode
							mconfKey.PrePrintMask = sftKey
							
						Case "UndoKeyBox"
							mconfKey.Undo = e.KeyCode
							mconfKey.UndoMask = sftKey
							
						Case "RedoKeyBox"
							mconfKey.Redo = e.KeyCode
							mconfKey.RedoMask = sftKey
							
						Case "ModeKeyBox"
							mconfKey.ChangeMode = e.KeyCode
							mconfKey.ChangeModeMask = sftKey
					End Select
					'キーを表示
					objTB.Text = pobjMF.ConvKeyCodeToText(e.KeyCode, sftKey)
					e.Handled = True
					
			End Select
		End If
		
		Exit Sub
		
' An error raised anywhere above lands here and ends the handler without any message.
Err_Box_KeyDown: 
		
	End Sub
	
	Private Sub KeyBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PrintKeyBox.KeyDown, PrePrintKeyBox.KeyDown, UndoKeyBox.KeyDown, RedoKeyBox.KeyDown, ModeKeyBox.KeyDown
		' The one KeyDown handler for all five boxes forwards to the shared routine, which tells
		' the boxes apart by sender.
		Box_KeyDown(sender, e)
	End Sub
	Private Sub OkKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkKey.Click
		With pobjMF
			
			' Values are stored per user under HKEY_CURRENT_USER, in the section set on the next
			' line.
			.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
			.RegSection = "Software\Evdeza\Valtebex\Conf"
			'キーコンフィグデータ
			.RegistorySave("PrintKey", mconfKey.Print)
			' All ten values are written before pconfKey is touched. This method has no error
			' handler, so if a save raises, the rest is skipped and the dialog stays open.
			.RegistorySave("PrintMaskKey", mconfKey.PrintMask)
			.RegistorySave("PrePrintKey", mconfKey.PrePrint)
			.RegistorySave("PrePrintMaskKey", mconfKey.PrePrintMask)
			.RegistorySave("UndoKey", mconfKey.Undo)
			.RegistorySave("UndoMaskKey", mconfKey.UndoMask)
			.RegistorySave("RedoKey", mconfKey.Redo)
			.RegistorySave("RedoMaskKey", mconfKey.RedoMask)
			.RegistorySave("ChangeModeKey", mconfKey.ChangeMode)
			.RegistorySave("ChangeModeMaskKey", mconfKey.ChangeModeMask)
			
		End With
		
		'メインへコピー
		With pconfKey
			' The working copy is published to the shared settings only after the registry writes
			' succeed.
			.Print = mconfKey.Print
			.PrintMask = mconfKey.PrintMask
			.PrePrint = mconfKey.PrePrint
			.PrePrintMask = mconfKey.PrePrintMask
			.Undo = mconfKey.Undo
			.UndoMask = mconfKey.UndoMask
			.Redo = mconfKey.Redo
			.RedoMask = mconfKey.RedoMask
			.ChangeMode = mconfKey.ChangeMode
			.ChangeModeMask = mconfKey.ChangeModeMask
		End With
		
		' Closing raises FormClosed, which clears pfrmKeyConfWin.
		Me.Close()
	End Sub

End Class
