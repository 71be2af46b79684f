''' <summary>
''' A dialog that lets the user pick a new directory for print template (.hpt) files and then moves
''' every template there from the current directory. Load lays the controls out from measured sizes,
''' fills the path box from pstrTemplatePath and works out the default directory. OK checks that the
''' target is named "Template" and that the current account can write to it, then copies and deletes
''' each file. Afterwards it stores the new path and its parent in the registry and hands the
''' outcome back through pstrMoveResult and pbolMoveCancelFlg. The default path in mstrDefPath is
''' shared between Load, the default-reset button and the text-changed handler that enables or
''' disables that button.
''' </summary>
Public Class frmMoveWin
    ''' <summary>
    ''' Default template directory. It stays empty until the end of Load, so the text-changed
    ''' handler compares against "" until Load calls it again.
    ''' </summary>
    Private mstrDefPath As String = ""
    ''' <summary>
    ''' Values match the numbering of Environment.SpecialFolder (Desktop 0, Favorites 6, Startup 7,
    ''' ApplicationData 26, System 37), so GetSpecialFolder can cast one directly into the other.
    ''' </summary>
    Public Enum GSF As Integer 'GetSpecialFolders
        Desktop = 0
        Favorites = 6
        ApplicationData = 26
        SystemFolder = 37
        Startup = 7
    End Enum
    Private Sub frmMoveWin_Load( _
                        ByVal sender As System.Object, _
                        ByVal e As System.EventArgs _
                        ) Handles MyBase.Load

        Dim strR$ = ""
        Dim intH% = 0

        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = Me.OkKey
        Me.CancelButton = Me.CancelKey

        Me.Text = "印刷テンプレートの設定"

        ' pbolMoveDialogFlg picks the wording. When it is set, the text explains that the current
        ' directory is not editable by the logged-in account; otherwise it is a plain request to
        ' choose a directory. Both branches use the same 160-pixel panel height.
        If pbolMoveDialogFlg = True Then
            strR = "　現在設定されている印刷テンプレート用のディレクトリは"
            strR = strR & "現在ログインしているアカウントではファイルの編集等が行えない"
            strR = strR & "ディレクトリに設定されています。　現在ログインしている"
            strR = strR & "アカウントでもファイルの編集が可能なディレクトリに変更してください。" & vbNewLine & vbNewLine
            strR = strR & "　指定する際は、ファイルの読み書きが可能なディレクトリを指定し、"
            strR = strR & "必ずTemplateというディレクトリ名にしてください。" & vbNewLine & vbNewLine
            strR = strR & "　「ＯＫ」ボタンを押すと新しく設定されたディレクトリに"
            strR = strR & "印刷テンプレートファイルをすべて移動します。" & vbNewLine
            strR = strR & "　「キャンセル」ボタンを押すと設定をキャンセルします。" & vbNewLine

            intH = 160
        Else
            strR = "　印刷テンプレート用のディレクトリを指定してください。" & vbNewLine & vbNewLine
            strR = strR & "　印刷テンプレートファイル保存ディレクトリは、秀丸パブリッシャーで"
            strR = strR & "使用する印刷テンプレートファイルを保存するディレクトリを指定してください。" & vbNewLine
            strR = strR & "　指定する際は、ファイルの読み書きが可能なディレクトリを指定し、"
            strR = strR & "必ずTemplateというディレクトリ名にしてください。" & vbNewLine & vbNewLine
            strR = strR & "　「ＯＫ」ボタンを押すと新しく設定されたディレクトリに"
            strR = strR & "印刷テンプレートファイルをすべて移動します。" & vbNewLine
            strR = strR & "　「キャンセル」ボタンを押すと設定をキャンセルします。" & vbNewLine

            intH = 160
        End If
        ' Layout is built top-down and each step reads positions set by the one before. The panel
        ' gets a 12-pixel margin inside the client area, and the label sits 6 pixels inside the
        ' panel.
        pobjMF.ControlMove( _
              Me.InfoPanel _
            , 12 _
            , 12 _
            , Me.ClientRectangle.Width - (12 * 2) _
            , intH _
            )
        Me.InfoLabel.Text = strR

        pobjMF.ControlMove( _
              Me.InfoLabel _
            , 6 _
            , 6 _
            , Me.InfoPanel.ClientRectangle.Width - (6 * 2) _
            , Me.InfoPanel.ClientRectangle.Height - (6 * 2) _
            )

        ' Setting Text here fires NewDirText_TextChanged while mstrDefPath is still empty, which
        ' is why the handler is called again at the end of Load.
        Me.NewDirText.Text = pstrTemplatePath
        ' The text box sits 6 pixels below the panel. It is narrowed by its own height plus 6 so
        ' that the square browse button fits beside it within the panel width.
        pobjMF.ControlMove( _
              Me.NewDirText _
            , Me.InfoPanel.Left _
            , Me.InfoPanel.Top + Me.InfoPanel.Height + 6 _
            , Me.InfoPanel.Width - ((6 * 1) + Me.NewDirText.Height) _
            , -1 _
            )

        Me.FKey.Height = Me.NewDirText.Height
        Me.FKey.Width = Me.NewDirText.Height

        pobjMF.ControlMove( _
              Me.FKey _
            , Me.NewDirText.Left + Me.NewDirText.Width + 6 _
            , Me.NewDirText.Top _
            , -1 _
            , -1 _
            )

        Me.OkKey.Text = "ＯＫ"
        Me.CancelKey.Text = "キャンセル"

        ' DLabel serves only to measure caption text, and the button width is the measured width
        ' plus 12 with a floor of 88. For example, a 40-pixel caption gives 52, so 88 is used; a
        ' 100-pixel caption gives 112.
        Me.DLabel.Text = Me.OkKey.Text
        If Me.DLabel.Width + 12 < 88 Then
            Me.OkKey.Width = 88
        Else
            Me.OkKey.Width = Me.DLabel.Width + 12
        End If

        Me.DLabel.Text = Me.CancelKey.Text
        If Me.DLabel.Width + 12 < 88 Then
            Me.CancelKey.Width = 88
        Else
            Me.CancelKey.Width = Me.DLabel.Width + 12
        End If

        ' Cancel is right-aligned 12 pixels from the client edge, and OK is placed 6 pixels to its
        ' left. The default-reset button is left-aligned at 12 on the same row.
        pobjMF.ControlMove( _
              Me.CancelKey _
            , Me.ClientRectangle.Width - ((12 * 1) + Me.CancelKey.Width) _
            , Me.FKey.Top + Me.FKey.Height + 6 _
            , -1 _
            , 21 _
            )

        pobjMF.ControlMove( _
              Me.OkKey _
            , Me.CancelKey.Left - ((6 * 1) + Me.OkKey.Width) _
            , Me.CancelKey.Top _
            , -1 _
            , 21 _
            )

        pobjMF.ControlMove( _
              Me.DefKey _
            , 12 _
            , Me.OkKey.Top _
            , -1 _
            , 21 _
            )


        ' The client area must end 12 pixels below the OK button. Adding the difference between
        ' Height and ClientRectangle.Height converts that client height into the outer window
        ' height, which includes the border and caption.
        Me.Height = (Me.OkKey.Top + Me.OkKey.Height + 12) _
                    + (Me.Height - Me.ClientRectangle.Height)

        With Me.HLPCtl
            Dim strW$ = ""
            strW = "　印刷テンプレートを保存するディレクトリを指定します。" & vbNewLine
            strW = strW & "　ディレクトリ名は「Template」としてください。"
            .SetHelpString(Me.NewDirText, strW)

            strW = "　印刷テンプレートを保存するディレクトリを選択するための"
            strW = strW & "ダイアログが表示されます。"
            .SetHelpString(Me.FKey, strW)
        End With

        Me.Cursor = Cursors.Default

        ' An OS major version below 6 keeps templates under the application's own folder. Version
        ' 6 and above uses a fixed subpath under the per-user application data folder, with the
        ' trailing backslash stripped.
        If pobjMF.GetOSMajorVersion < 6 Then
            mstrDefPath = My.Application.Info.DirectoryPath & "\Template"
        Else
            mstrDefPath = Me.GetSpecialFolder(GSF.ApplicationData, True) & _
                         "\Evdeza\valtebex\Template"
        End If

        ' Re-runs the enable check now that mstrDefPath is known, so the reset button starts
        ' disabled when the box already shows the default.
        Me.NewDirText_TextChanged(Me.NewDirText, New System.EventArgs)


    End Sub

    Private Sub CancelKey_Click( _
                        ByVal sender As System.Object, _
                        ByVal e As System.EventArgs _
                        ) Handles CancelKey.Click

        ' An empty result together with a False flag is what the caller receives on cancel;
        ' OkKey_Click sets the opposite pair.
        pstrMoveResult = ""
        pbolMoveCancelFlg = False
        Me.Close()

    End Sub

    Private Sub FKey_Click( _
                        ByVal sender As System.Object, _
                        ByVal e As System.EventArgs _
                        ) Handles FKey.Click

        ' The outer loop repeats the folder dialog only when the user rejects the proposed
        ' "\Template" suffix. Every other path reaches the Exit Do at the end, so
        ' OK-with-valid-name and dialog-cancel both run once.
        Do

            Dim objRes As DialogResult
            With Me.FBD
                Dim strW$ = ""
                strW = "　印刷テンプレート保存ディレクトリを指定してください。" & vbNewLine
                strW = strW & "　選択ディレクトリ名は「Template」としてください。" & vbNewLine
                .Description = strW

                Dim dblS As Double
                Dim strT$ = Me.NewDirText.Text
                Dim lngT% = 0
                ' Walks up the typed path until FolderCheck accepts an existing folder, so the
                ' dialog opens at the nearest existing ancestor. For example, "D:\a\b\Template" is
                ' tried, then "D:\a\b", then "D:\a". If no backslash remains, the loop stops with
                ' the last trimmed string.
                Do
                    If pobjMF.FolderCheck(strT, dblS) = False Then
                        lngT = InStrRev(strT, "\")
                        If lngT = 0 Then Exit Do
                        strT = Microsoft.VisualBasic.Left(strT, lngT - 1)
                    Else
                        Exit Do
                    End If
                Loop

                .SelectedPath = strT
                .ShowNewFolderButton = True
            End With

            objRes = Me.FBD.ShowDialog()

            If DialogResult.OK = objRes Then
                Dim strFld$ = Me.FBD.SelectedPath
                ' Takes the last path segment, compared case-insensitively. "D:\x\template" is
                ' accepted as is, while "D:\x\Docs" leads to offering "D:\x\Docs\Template".
                Dim lngR% = InStrRev(strFld, "\")
                strFld = Mid(strFld, lngR + 1)
                If LCase(strFld) <> "template" Then
                    Dim strMsg$ = "　ディレクトリ名が「Template」では無いので" _
                            & vbNewLine & vbNewLine
                    strMsg = strMsg & "　" & Me.FBD.SelectedPath & "\Template" & vbNewLine & vbNewLine
                    strMsg = strMsg & "に設定されますがよろしいですか？"
                    Select Case MsgBox(strMsg, MsgBoxStyle.YesNo + vbQuestion, _
                                        My.Application.Info.Title)
                        Case MsgBoxResult.No
                            Continue Do
                        Case MsgBoxResult.Yes
                            Me.NewDirText.Text = _
                                    Me.FBD.SelectedPath & "\Template"
                            Exit Do
                    End Select
                Else
                    Me.NewDirText.Text = _
                            Me.FBD.SelectedPath
                End If
            End If
            Exit Do
        Loop

    End Sub

    Private Sub OkKey_Click( _
                        ByVal sender As System.Object, _
                        ByVal e As System.EventArgs _
                        ) Handles OkKey.Click

        Dim strT$ = Me.NewDirText.Text & "\_____tmp.hpt"
        Dim strR$ = ""
        Dim lngR% = 0

        ' 指定されたディレクトリにファイルの書き込みができるか事前確認する
        If pstrTemplatePath = Me.NewDirText.Text Then
            strR = ""
            strR = strR & "　ディレクトリは変更されていません。"
            strR = strR & vbNewLine
            strR = strR & "　変更せずに終了する場合は、キャンセルボタンを押してください。"
            MsgBox(strR, MsgBoxStyle.Critical, My.Application.Info.Title)
            Me.NewDirText.Focus()
            Exit Sub
        End If

        ' Same last-segment rule as the browse dialog, applied here because the path can also be
        ' typed by hand.
        lngR = InStrRev(Me.NewDirText.Text, "\")
        If LCase(Mid(Me.NewDirText.Text, lngR + 1)) <> "template" Then
            strR = ""
            strR = strR & "　指定されたディレクトリは、秀丸パブリッシャーで扱える形式の"
            strR = strR & "ディレクトリ構成になっていません。"
            strR = strR & vbNewLine
            strR = strR & "　印刷テンプレートの保存ディレクトリは必ず、"
            strR = strR & "「 Template 」というディレクトリ名になっていなければいけません。"
            MsgBox(strR, MsgBoxStyle.Critical, My.Application.Info.Title)
            Me.NewDirText.Focus()
            Exit Sub
        End If

        ' A missing folder is created first. The existence check that follows covers both the
        ' already-existing and the just-created cases before the write probe.
        If pFileCls.CheckFolder(Me.NewDirText.Text) = False Then
            If pFileCls.CreateFolder(Me.NewDirText.Text) = False Then
                strR = ""
                strR = strR & "　指定されたディレクトリは、今現在ログインしているアカウント"
                strR = strR & "ではアクセスできません。"
                strR = strR & vbNewLine
                strR = strR & "　他のディレクトリに変更してください。"
                MsgBox(strR, MsgBoxStyle.Critical, My.Application.Info.Title)
                Me.NewDirText.Focus()
                Exit Sub
            End If
        End If

        If pFileCls.CheckFolder(Me.NewDirText.Text) = False Then
            strR = ""
            strR = strR & "　指定されたディレクトリは、今現在ログインしているアカウント"
            strR = strR & "ではアクセスできません。"
            strR = strR & vbNewLine
            strR = strR & "　他のディレクトリに変更してください。"
            MsgBox(strR, MsgBoxStyle.Critical, My.Application.Info.Title)
            Me.NewDirText.Focus()
            Exit Sub
        End If

        ' Probe write: a small Shift-JIS file is written into the target and then looked for. Only
        ' its presence proves the account can write there, after which it is deleted without a
        ' message.
        pFileCls.TextWriteAll( _
                               strT _
                             , "TEST" _
                             , FSCls.FILEENCODETYPE.SHIFTJIS _
                             )

        If pFileCls.CheckFile(strT) = False Then
            strR = ""
            strR = strR & "　指定されたディレクトリは、今現在ログインしているアカウント"
            strR = strR & "ではアクセスできません。"
            strR = strR & vbNewLine
            strR = strR & "　他のディレクトリに変更してください。"
            MsgBox(strR, MsgBoxStyle.Critical, My.Application.Info.Title)
            Me.NewDirText.Focus()
            Exit Sub
        End If
        pFileCls.DeleteFile(strT, FSCls.FILEDELETEMODE.NoMessage)

        ' Answering No leaves the dialog open, with a note to use Cancel to abandon the change.
        strR = ""
        strR = strR & "　指定されたディレクトリに印刷テンプレートファイルを"
        strR = strR & "移動してもよろしいですか？" & vbNewLine & vbNewLine
        Select Case MsgBox(strR, MsgBoxStyle.YesNo + vbQuestion, _
                            My.Application.Info.Title)
            Case MsgBoxResult.No
                strR = ""
                strR = strR & "　印刷テンプレート保存ディレクトリの変更を"
                strR = strR & "キャンセルする場合は「キャンセル」ボタンを押して"
                strR = strR & "ダイアログを閉じてください。"

                MsgBox(strR, MsgBoxStyle.Information, _
                            My.Application.Info.Title)

                Exit Sub

        End Select

        ' All .hpt names in the old directory are gathered with Dir before any file is moved, so
        ' the moves do not run while Dir is still enumerating. The move loop stops at the first
        ' empty slot, which marks the end of the list.
        Dim strF(1000) As String
        Dim strS$ = ""
        lngR = 0
        strS = Dir(pstrTemplatePath & "\*.hpt")
        Do While True
            If strS = "" Then Exit Do
            strF(lngR) = strS
            strS = ""
            strS = Dir()
            lngR = lngR + 1
        Loop

        For lngR = 0 To 999
            strS = ""
            strS = strF(lngR)
            If strS = "" Then Exit For
            ' When a file of the same name exists in the target, the user decides per file.
            ' Declining leaves that template in the old directory and goes on with the next one.
            If pFileCls.CheckFile(Me.NewDirText.Text _
                        & "\" & strS) = True Then
                strR = ""
                strR = "　印刷テンプレートのコピー先に既に " & strS & " が"
                strR = strR & "存在します。" & vbNewLine
                strR = strR & "　上書きしますか？"

                Select Case MsgBox(strR, MsgBoxStyle.YesNo + vbQuestion, _
                                    My.Application.Info.Title)
                    Case MsgBoxResult.No
                        ' とりあえず無視して続行する
                        Continue For
                    Case MsgBoxResult.Yes
                        ' A move is copy, verify, then delete. The copy is tried twice, and the
                        ' source is deleted only once a copy has succeeded (the target file was
                        ' there before). After two failures the source stays and only a notice is
                        ' shown.
                        If pFileCls.CopyFile(strS, pstrTemplatePath, Me.NewDirText.Text, True) = False Then
                            If pFileCls.CopyFile(strS, pstrTemplatePath, Me.NewDirText.Text, True) = False Then
                                strR = ""
                                strR = strR & "　印刷テンプレートファイルの"
                                strR = strR & vbNewLine
                                strR = strR & strS & vbNewLine
                                strR = strR & "が新しいディレクトリにコピーできません。" & vbNewLine
                                strR = strR & "　無視して作業を続行します。"

                                MsgBox(strR, MsgBoxStyle.Information, _
                                            My.Application.Info.Title)

                                Continue For
                            Else
                                pFileCls.DeleteFile(pstrTemplatePath & "\" & strS, FSCls.FILEDELETEMODE.NoMessage)
                            End If

                        Else
                            pFileCls.DeleteFile(pstrTemplatePath & "\" & strS, FSCls.FILEDELETEMODE.NoMessage)

                        End If
                End Select
            Else
                ' Without a conflict, the copy is judged by whether the target file exists
                ' afterwards rather than by CopyFile's return value. One retry is made, and the
                ' source is deleted only when the target is present.
                pFileCls.CopyFile(strS, pstrTemplatePath, Me.NewDirText.Text, True)
                If pFileCls.CheckFile(Me.NewDirText.Text _
                            & "\" & strS) = False Then
                    pFileCls.CopyFile(strS, pstrTemplatePath, Me.NewDirText.Text, True)

                    If pFileCls.CheckFile(Me.NewDirText.Text _
                                & "\" & strS) = False Then
                        strR = ""
                        strR = strR & "　印刷テンプレートファイルの"
                        strR = strR & vbNewLine
                        strR = strR & strS & vbNewLine
                        strR = strR & "が新しいディレクトリにコピーできません。" & vbNewLine
                        strR = strR & "　無視して作業を続行します。"

                        MsgBox(strR, MsgBoxStyle.Information, _
                                    My.Application.Info.Title)
                    Else
                        pFileCls.DeleteFile(pstrTemplatePath & "\" & strS, FSCls.FILEDELETEMODE.NoMessage)
                    End If
                Else
                    pFileCls.DeleteFile(pstrTemplatePath & "\" & strS, FSCls.FILEDELETEMODE.NoMessage)
                End If
            End If
        Next

        Dim strP$ = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath)
        Dim strD$ = ""

        ' strD is the parent of the new Template directory, for example "D:\Work" for
        ' "D:\Work\Template". The help file is copied there, and the same value is saved as
        ' MyPath.
        lngR = InStrRev(Me.NewDirText.Text, "\")
        strD = Mid(Me.NewDirText.Text, 1, lngR - 1)

        pFileCls.CopyFile("valtebex.chm", strP, strD, True)

        With pobjMF
            ' Both values go under HKEY_CURRENT_USER, so the new location applies only to the
            ' current account.
            .RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
            .RegSection = "Software\Evdeza\Valtebex\Conf"
            .RegistorySave( _
                "TemplatePath" _
              , Me.NewDirText.Text _
            )
            .RegistorySave( _
                "MyPath" _
              , strD _
            )
        End With

        strR = ""
        strR = strR & "　印刷テンプレートファイルを新しいディレクトリに"
        strR = strR & "すべて移動しました。" & vbNewLine
        MsgBox(strR, MsgBoxStyle.Information, _
                    My.Application.Info.Title)

        ' The caller reads the new path and the True flag as a completed move.
        pstrMoveResult = Me.NewDirText.Text
        pbolMoveCancelFlg = True
        Me.Close()


    End Sub

    Private Sub DefKey_Click( _
                        ByVal sender As System.Object, _
                        ByVal e As System.EventArgs _
                        ) Handles DefKey.Click

        ' Only fills the text box with the default. Nothing moves until OK is pressed, and the
        ' change of text disables this button through NewDirText_TextChanged.
        Dim strR$ = "印刷テンプレートファイル保存ディレクトリを標準のディレクトリ"
        strR = strR & "「" & Me.mstrDefPath & "」に再設定してもよろしいですか？"

        If MsgBoxResult.No = MsgBox(strR, MsgBoxStyle.YesNo + vbQuestion, _
                                My.Application.Info.Title) Then
            Me.NewDirText.Focus()
            Exit Sub
        End If

        Me.NewDirText.Text = Me.mstrDefPath
        Me.NewDirText.Focus()


    End Sub

    ''' <summary>
    ''' Resolves a folder through Environment.GetFolderPath, and CutEndFlg normalises the trailing
    ''' separator. True strips one trailing backslash ("X\" becomes "X"), while False appends one if
    ''' it is absent.
    ''' </summary>
    Public Function GetSpecialFolder( _
                    ByVal FolderType As frmMoveWin.GSF _
                  , Optional ByVal CutEndFlg As Boolean = True) As String
        ' Any runtime error in the body is skipped, and the function returns whatever value had
        ' been assigned by then.
        On Error Resume Next

        GetSpecialFolder = Environment.GetFolderPath(CType(FolderType, Environment.SpecialFolder))

        If CutEndFlg Then
            If "\" = Mid(GetSpecialFolder, GetSpecialFolder.Length, 1) Then
                GetSpecialFolder = Mid(GetSpecialFolder, 1, GetSpecialFolder.Length - 1)
            End If
        Else
            If "\" <> Mid(GetSpecialFolder, GetSpecialFolder.Length, 1) Then
                GetSpecialFolder = GetSpecialFolder & "\"
            End If
        End If

    End Function

    Private Sub NewDirText_TextChanged( _
                        ByVal sender As Object _
                      , ByVal e As System.EventArgs _
                      ) Handles NewDirText.TextChanged

        ' Case-insensitive, so "…\template" and "…\Template" both count as the default and disable
        ' the reset button.
        If LCase(mstrDefPath) = LCase(Me.NewDirText.Text) Then
            Me.DefKey.Enabled = False
        Else
            Me.DefKey.Enabled = True
        End If

    End Sub

End Class
