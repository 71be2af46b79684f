' Keeps one print template at a time in the shared HPTCode.HPTForm structure and moves it between
' that structure and .hpt files in INI layout. LoadHPT clears the structure and reads the device
' and body keys through the Windows INI API. It parses the box sections by splitting the raw file
' text, then derives printer metrics and the page range. SaveHPT2 writes the structure back key by
' key into a freshly deleted file. Edits go through CheckBoxPoint, MoveBox or DeleteBoxSection and
' then RefreshPreview, which saves, reloads in NEWREAD mode to push a snapshot onto parrHPTBuffer,
' and redraws the preview; undo and redo write a stored snapshot over the file and reload it.
Imports System.Runtime.InteropServices

''' <summary>
''' Loads, edits and saves print templates (.hpt, INI format) held in HPTCode.HPTForm. It keeps the
''' undo and redo snapshots in parrHPTBuffer and tracks which body or box is selected.
''' </summary>
Public Class HPTCls
    '---------------------------------
    'データ
    '---------------------------------
    Public ActiveBufferIndex As Integer                 'パラメータバッファのドライブカーソル
    ''' <summary>
    ''' Together with ActiveBodyIndex this holds the current selection, where -1 means nothing of
    ''' that kind is selected. CheckBoxPoint sets one of the pair to the hit index and the other to
    ''' -1, and DeleteBoxSection resets both. ActiveBufferIndex, declared above, is the slot of
    ''' parrHPTBuffer that matches the file now loaded; LoadHPT moves it between 0 and 99 as
    ''' snapshots are pushed, undone and redone.
    ''' </summary>
    Public ActiveBoxIndex As Short          'クリックされたボックスの場所
    ''' <summary>
    ''' Body numbers count from 1: slot 1 is the [Body] section and slot n is [Bodyn].
    ''' RefreshPreview checks this field before ActiveBoxIndex when it redraws the selection frame,
    ''' so a body selection wins if both were ever set.
    ''' </summary>
    Public ActiveBodyIndex As Integer          'クリックされたボディの場所
    ''' <summary>
    ''' Chooses how LoadHPT treats the snapshot history before it parses the file. ORIGINAL records
    ''' the file as the state at the current slot. UNDO and REDO step ActiveBufferIndex and write
    ''' that snapshot over the file. NEWREAD pushes the file as a new snapshot and drops any redo
    ''' states. NONE matches no branch of the Select Case, so the file is parsed with the history
    ''' left as it is.
    ''' </summary>
    Public Enum HPTREADMODE
        ORIGINAL = 0
        UNDO = 1
        REDO = 2
        NEWREAD = 3
        NONE = 4
    End Enum

    ''' <summary>
    ''' Target position for MoveBox: Top moves the box to slot 1 and Bottom to the last used slot.
    ''' CheckBoxPoint tests boxes from the highest index down, so after Bottom the moved box is the
    ''' first one hit where boxes overlap.
    ''' </summary>
    Public Enum MBMP
        Top = 0
        Bottom = 1
    End Enum

    '--関数定義
    Private Declare Function GetPrivateProfileString _
            Lib "kernel32" Alias "GetPrivateProfileStringW" _
                (<MarshalAs(UnmanagedType.LPWStr)> ByVal lpApplicationName As String, _
                 <MarshalAs(UnmanagedType.LPWStr)> ByVal lpKeyName As String, _
                 <MarshalAs(UnmanagedType.LPWStr)> ByVal lpDefault As String, _
                 <MarshalAs(UnmanagedType.LPWStr)> ByVal lpReturnedString As System.Text.StringBuilder, _
                 ByVal nSize As Integer, _
                 <MarshalAs(UnmanagedType.LPWStr)> ByVal lpFileName As String) _
            As Integer

    ''' <summary>
    ''' Unicode INI entry points used by GetValue and SetValue. The writer creates the file and
    ''' section when they do not exist yet, which SaveHPT2 relies on after deleting the old file,
    ''' and it returns zero on failure, which SetValue turns into False. The reader returns the
    ''' number of characters it copied, excluding the terminating null.
    ''' </summary>
    Private Declare Function WritePrivateProfileString _
        Lib "kernel32" Alias "WritePrivateProfileStringW" _
            (<MarshalAs(UnmanagedType.LPWStr)> ByVal lpApplicationName As String, _
             <MarshalAs(UnmanagedType.LPWStr)> ByVal lpKeyName As String, _
             <MarshalAs(UnmanagedType.LPWStr)> ByVal lpstring As String, _
             <MarshalAs(UnmanagedType.LPWStr)> ByVal lpFileName As String) _
        As Integer

    '---------------------------------
    '関数
    '---------------------------------
    '***************************************************************
    '*　関数名：　MakeSampleHPT400
    '*　機能：　テンプレート作成
    '*　戻り値：　なし
    '*　機能説明：
    '*　備考：　tSを起動するとtemplateフォルダがなければここに作る
    '*　　　　　書き込みの中の改行コードは\n\r
    '*　作成日時：　2007/09/20
    '*　変更履歴：
    '***************************************************************
    Public Sub MakeSampleHPT400()
        ' Writes three sample templates into pstrTemplatePath, each only when its file is missing,
        ' so an existing file is left untouched. Every sample has a [Body] whose cx and cy size
        ' all bodies, a [Body2] that gives only a second position, and two page-number boxes
        ' placed under the two bodies.
        Dim strTempPath As String
        Dim wstr As String

        strTempPath = ""
        wstr = ""

        '---リワーク用-----------------------
        strTempPath = pstrTemplatePath & "\サンプル（袋綴じ印刷横書き用）.hpt"
        ' When CheckFile reports the file present, nothing is built or written and wstr stays
        ' empty for the next block.
        If pFileCls.CheckFile(strTempPath) = False Then
            '新規作成
            wstr = ""
            ' The file is assembled line by line in memory with CRLF endings and written in one
            ' call. The Comment value keeps its line break as the two characters \n, which LoadHPT
            ' turns back into CRLF through ChangeCrLf.
            wstr = wstr & "[Device]" & vbCrLf
            wstr = wstr & "PaperSize=""A4""" & vbCrLf
            wstr = wstr & "Orientation=1" & vbCrLf
            wstr = wstr & "Comment=横書き印刷用袋綴じ印刷テンプレートのサンプルです。\n左開きになっています。" & vbCrLf
            ' Body 1 is at x=10 and Body2 at x=155, each 132 mm wide, so the two text areas sit
            ' side by side with a 13 mm gap between 142 and 155; the body ends at 10+180=190 mm
            ' down.
            wstr = wstr & "[Body]" & vbCrLf
            wstr = wstr & "x=10" & vbCrLf
            wstr = wstr & "y=10" & vbCrLf
            wstr = wstr & "cx=132" & vbCrLf
            wstr = wstr & "cy=180" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=10" & vbCrLf
            wstr = wstr & "printstyle=0" & vbCrLf
            wstr = wstr & "printsymbol=1" & vbCrLf
            wstr = wstr & "printlineno=1" & vbCrLf
            wstr = wstr & "printbackcolor=0" & vbCrLf
            wstr = wstr & "printfilename=0" & vbCrLf
            wstr = wstr & "printpageno=0" & vbCrLf
            wstr = wstr & "LineFeed=0" & vbCrLf
            wstr = wstr & "Column=1" & vbCrLf
            wstr = wstr & "ColumnInterval=10" & vbCrLf
            wstr = wstr & "Orikaeshi=0" & vbCrLf
            ' An empty OrikaeshiSpec reads back as the default 20, because GetValue maps an empty
            ' value to its default and LoadHPT passes 20 as that default.
            wstr = wstr & "OrikaeshiSpec=" & vbCrLf
            ' Only x and y are given for Body2: LoadHPT reads no other key for bodies after the
            ' first, and CheckBoxPoint and MakeVBox size every body with Body 1's cx and cy.
            wstr = wstr & "[Body2]" & vbCrLf
            wstr = wstr & "x=155" & vbCrLf
            wstr = wstr & "y=10" & vbCrLf
            ' Box1 and Box2 sit at y=195, just under the bodies' lower edge at 190, with the same
            ' x and width as the body above each. text=pagenum is one of the six keywords SaveHPT2
            ' writes unquoted; the two boxes differ only in x and format.
            wstr = wstr & "[Box1]" & vbCrLf
            wstr = wstr & "x=10" & vbCrLf
            wstr = wstr & "y=195" & vbCrLf
            wstr = wstr & "cx=132" & vbCrLf
            wstr = wstr & "cy=3" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=pagenum" & vbCrLf
            wstr = wstr & "format=""- n -""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ Ｐゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=transparent" & vbCrLf
            wstr = wstr & "bgcolor=FFFFFF" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=" & vbCrLf
            wstr = wstr & "[Box2]" & vbCrLf
            wstr = wstr & "x=155" & vbCrLf
            wstr = wstr & "y=195" & vbCrLf
            wstr = wstr & "cx=132" & vbCrLf
            wstr = wstr & "cy=3" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=pagenum" & vbCrLf
            wstr = wstr & "format=""- n2 -""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ Ｐゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=transparent" & vbCrLf
            wstr = wstr & "bgcolor=FFFFFF" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=" & vbCrLf
            ' Written as Shift-JIS, the same encoding LoadHPT uses when it reads the file as raw
            ' text for the box sections. wstr is emptied afterwards so the next block starts a
            ' fresh file.
            pFileCls.TextWriteAll(strTempPath, wstr, FSCls.FILEENCODETYPE.SHIFTJIS)
            wstr = ""
            strTempPath = ""
        End If
        '---リワーク用-----------------------
        strTempPath = pstrTemplatePath & "\サンプル（袋綴じ印刷縦書き用）.hpt"
        ' This block appends without clearing wstr first, yet wstr is empty here on every path: it
        ' starts as an empty string, and the previous block empties it after writing.
        If pFileCls.CheckFile(strTempPath) = False Then
            '新規作成
            wstr = wstr & "[Device]" & vbCrLf
            wstr = wstr & "PaperSize=""A4""" & vbCrLf
            wstr = wstr & "Orientation=1" & vbCrLf
            wstr = wstr & "Comment=縦書き印刷用袋綴じ印刷テンプレートのサンプルです。\n右開きになっています。" & vbCrLf
            wstr = wstr & "[Body]" & vbCrLf
            ' This variant mirrors the first: Body 1 moves to x=155 and Body2 to x=10. The boxes
            ' keep x=10 and x=155 but swap formats, so the n2 format now sits under Body2 at x=10
            ' and the n format under Body 1. Tategaki=1 is read by LoadHPT into the body's
            ' Tategaki field unchanged.
            wstr = wstr & "x=155" & vbCrLf
            wstr = wstr & "y=10" & vbCrLf
            wstr = wstr & "cx=132" & vbCrLf
            wstr = wstr & "cy=180" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=10" & vbCrLf
            wstr = wstr & "printstyle=0" & vbCrLf
            wstr = wstr & "printsymbol=1" & vbCrLf
            wstr = wstr & "printlineno=1" & vbCrLf
            wstr = wstr & "printbackcolor=0" & vbCrLf
            wstr = wstr & "printfilename=0" & vbCrLf
            wstr = wstr & "printpageno=0" & vbCrLf
            wstr = wstr & "LineFeed=0" & vbCrLf
            wstr = wstr & "Column=1" & vbCrLf
            wstr = wstr & "ColumnInterval=10" & vbCrLf
            wstr = wstr & "Orikaeshi=0" & vbCrLf
            wstr = wstr & "OrikaeshiSpec=" & vbCrLf
            wstr = wstr & "Tategaki=1" & vbCrLf
            wstr = wstr & "[Body2]" & vbCrLf
            wstr = wstr & "x=10" & vbCrLf
            wstr = wstr & "y=10" & vbCrLf
            wstr = wstr & "[Box1]" & vbCrLf
            wstr = wstr & "x=10" & vbCrLf
            wstr = wstr & "y=195" & vbCrLf
            wstr = wstr & "cx=132" & vbCrLf
            wstr = wstr & "cy=3" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=pagenum" & vbCrLf
            wstr = wstr & "format=""- n2 -""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ Ｐゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=transparent" & vbCrLf
            wstr = wstr & "bgcolor=FFFFFF" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=" & vbCrLf
            wstr = wstr & "[Box2]" & vbCrLf
            wstr = wstr & "x=155" & vbCrLf
            wstr = wstr & "y=195" & vbCrLf
            wstr = wstr & "cx=132" & vbCrLf
            wstr = wstr & "cy=3" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=pagenum" & vbCrLf
            wstr = wstr & "format=""- n -""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ Ｐゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=transparent" & vbCrLf
            wstr = wstr & "bgcolor=FFFFFF" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=" & vbCrLf
            pFileCls.TextWriteAll(strTempPath, wstr, FSCls.FILEENCODETYPE.SHIFTJIS)
            wstr = ""
            strTempPath = ""
        End If
        '---冊子印刷用-----------------------
        strTempPath = pstrTemplatePath & "\サンプル（冊子印刷用）.hpt"
        ' The third sample repeats the layout of the second, with bodies at 155 and 10 and the
        ' same box formats. It adds PrintMode=1 in [Device] and sets Tategaki=0; LoadHPT copies
        ' PrintMode into DeviceSection.PrintMode as a number without a range check.
        If pFileCls.CheckFile(strTempPath) = False Then
            '新規作成
            wstr = ""
            wstr = wstr & "[Device]" & vbCrLf
            wstr = wstr & "PaperSize=""A4""" & vbCrLf
            wstr = wstr & "Orientation=1" & vbCrLf
            wstr = wstr & "Comment=冊子印刷用の印刷テンプレートのサンプルです。\n左開きの中綴じ印刷となっています。" & vbCrLf
            wstr = wstr & "PrintMode=1" & vbCrLf
            wstr = wstr & "[Body]" & vbCrLf
            wstr = wstr & "x=155" & vbCrLf
            wstr = wstr & "y=10" & vbCrLf
            wstr = wstr & "cx=132" & vbCrLf
            wstr = wstr & "cy=180" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=10" & vbCrLf
            wstr = wstr & "printstyle=0" & vbCrLf
            wstr = wstr & "printsymbol=1" & vbCrLf
            wstr = wstr & "printlineno=1" & vbCrLf
            wstr = wstr & "printbackcolor=0" & vbCrLf
            wstr = wstr & "printfilename=0" & vbCrLf
            wstr = wstr & "printpageno=0" & vbCrLf
            wstr = wstr & "LineFeed=0" & vbCrLf
            wstr = wstr & "Column=1" & vbCrLf
            wstr = wstr & "ColumnInterval=10" & vbCrLf
            wstr = wstr & "Orikaeshi=0" & vbCrLf
            wstr = wstr & "OrikaeshiSpec=" & vbCrLf
            wstr = wstr & "Tategaki=0" & vbCrLf
            wstr = wstr & "[Body2]" & vbCrLf
            wstr = wstr & "x=10" & vbCrLf
            wstr = wstr & "y=10" & vbCrLf
            wstr = wstr & "[Box1]" & vbCrLf
            wstr = wstr & "x=10" & vbCrLf
            wstr = wstr & "y=195" & vbCrLf
            wstr = wstr & "cx=132" & vbCrLf
            wstr = wstr & "cy=3" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=pagenum" & vbCrLf
            wstr = wstr & "format=""- n2 -""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ Ｐゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=transparent" & vbCrLf
            wstr = wstr & "bgcolor=FFFFFF" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=" & vbCrLf
            wstr = wstr & "[Box2]" & vbCrLf
            wstr = wstr & "x=155" & vbCrLf
            wstr = wstr & "y=195" & vbCrLf
            wstr = wstr & "cx=132" & vbCrLf
            wstr = wstr & "cy=3" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=pagenum" & vbCrLf
            wstr = wstr & "format=""- n -""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ Ｐゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=transparent" & vbCrLf
            wstr = wstr & "bgcolor=FFFFFF" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=" & vbCrLf
            pFileCls.TextWriteAll(strTempPath, wstr, FSCls.FILEENCODETYPE.SHIFTJIS)
            wstr = ""
            strTempPath = ""
        End If

    End Sub

    'ボディの数を返す
    Public ReadOnly Property BodyCount() As Integer
        Get
            ' Body 1 is taken as present, so counting starts at slot 2 and stops at the first slot
            ' whose AttachFlg is False.
            Dim intCnt As Integer  'ループ制御
            Dim intReturn As Integer
            intReturn = 0
            '------------------------------------------------------
            For intCnt = 2 To MAX_BODYCOUNT
                '40未満のボディがあるか？
                If HPTCode.HPTForm.BodySection(intCnt).AttachFlg = False Then
                    Exit For
                End If
            Next
            ' With [Body] and [Body2] loaded, slot 3 is detached, the loop exits with intCnt=3 and
            ' the count is 2. When every slot up to MAX_BODYCOUNT is attached, the For loop ends
            ' with intCnt one past the limit and the count equals MAX_BODYCOUNT.
            intReturn = intCnt - 1
            BodyCount = intReturn
        End Get
    End Property


    '***************************************************************
    '*　関数名：　CheckTemplateFolder
    '*　機能：　tを更新できるか確認する
    '*　戻り値：　なし
    '*　機能説明：
    '*　作成日時：　2007/12/10
    '*　変更履歴：
    '***************************************************************
    Public Function CheckTemplateFolder() As Boolean
        '---まずは変数定義
        Dim dblFreeSpace As Double      '空き容量
        Dim stLogMsg As String
        On Error GoTo ErrorExit
        stLogMsg = "HC:CTF()"
        '---まずは返値を設定
        CheckTemplateFolder = False       '返値
        ' FolderCheck receives the template path and a variable for free space; the space it
        ' reports is not read afterwards. An error raised by the call jumps to ErrorExit, which
        ' leaves the return value already assigned above in place.
        pobjMF.FolderCheck(pstrTemplatePath, dblFreeSpace)

        Exit Function
ErrorExit:
        '---呼ばれた時点で返値は設定済み
    End Function

    '***************************************************************
    '*　関数名：　MoveBox
    '*　機能：　指定のボックスを最上位または最下位にする
    '*　戻り値：　移動後のボックス番号
    '*　機能説明：
    '*　備考：　
    '*　作成日時：　2008/10/05
    '*　変更履歴：
    '***************************************************************
    Public Function MoveBox(ByVal BoxIndex As Integer, ByVal MovePoint As MBMP) As Integer
        ' Reorders HPTCode.HPTForm.BoxSection in place and returns the box's new slot so the
        ' caller can keep it selected. BoxIndex must lie within the used slots 1 to last; the used
        ' range ends at the first box whose Cx is 0, so a zero-width box also ends the list.
        Dim intBoxCnt As Integer '整数カウンタ
        Dim intBoxLast As Short '整数カウンタ
        Dim intNewIndex As Integer '整数カウンタ
        Dim clsTempBox(MAX_BOXCOUNT) As HPTCode.HPT_BOX
        intBoxLast = 0

        '  **** CODE ****
        intBoxCnt = 1
        ' The list is copied first, and every slot below is filled from clsTempBox, never from
        ' BoxSection. Each slot then gets its entry from the original order even after earlier
        ' slots have been reassigned. clsTempBox covers indices 0..100, the same range ClearHPT
        ' clears.
        Do
            ' Boxes are copied only up to the first slot whose Cx is 0; that slot and every slot
            ' after it are left as they are by both moves.
            If HPTCode.HPTForm.BoxSection(intBoxCnt).Cx = 0 Then Exit Do
            clsTempBox(intBoxCnt) = HPTCode.HPTForm.BoxSection(intBoxCnt)
            intBoxCnt += 1
        Loop
        ' intBoxLast is the highest used slot: with five boxes the loop stops at slot 6 and
        ' intBoxLast is 5.
        intBoxLast = intBoxCnt - 1
        Select Case MovePoint
            ' Top: slot 1 takes the chosen box, slots 2 to BoxIndex take their left neighbours
            ' from the copy, and slots past BoxIndex keep their box. With five boxes and BoxIndex
            ' 3 the order becomes 3,1,2,4,5.
            Case MBMP.Top
                For intBoxCnt = 1 To intBoxLast
                    If intBoxCnt = 1 Then
                        HPTCode.HPTForm.BoxSection(1) = clsTempBox(BoxIndex)
                    ElseIf intBoxCnt <= BoxIndex Then
                        HPTCode.HPTForm.BoxSection(intBoxCnt) = clsTempBox(intBoxCnt - 1)
                    Else
                        HPTCode.HPTForm.BoxSection(intBoxCnt) = clsTempBox(intBoxCnt)
                    End If
                Next
                intNewIndex = 1
            ' Bottom: slots below BoxIndex keep their box, slots from BoxIndex to last-1 take the
            ' next box, and the last slot takes the chosen one. With five boxes and BoxIndex 2 the
            ' order becomes 1,3,4,5,2.
            Case MBMP.Bottom
                For intBoxCnt = 1 To intBoxLast
                    If intBoxCnt < BoxIndex Then
                        HPTCode.HPTForm.BoxSection(intBoxCnt) = clsTempBox(intBoxCnt)
                    ElseIf intBoxCnt = intBoxLast Then
                        HPTCode.HPTForm.BoxSection(intBoxCnt) = clsTempBox(BoxIndex)
                    Else
                        HPTCode.HPTForm.BoxSection(intBoxCnt) = clsTempBox(intBoxCnt + 1)
                    End If
                Next
                ' The moved box now sits at the last used slot, so that slot is returned for the
                ' new selection.
                intNewIndex = intBoxLast
        End Select
        '  **** CODE ****
        MoveBox = intNewIndex

    End Function

    '***************************************************************
    '*　関数名：　CheckBoxPoint
    '*　機能：　指定位置にあるボックスを返す
    '*　戻り値：　ボックス番号
    '*　機能説明：
    '*　備考：　　ボックスナンバーがなければ-1が返る
    '*　　　　　　Cx、Cyはピクセル座標
    '*　　　　　　AFlgは、ボディかを返す
    '*　作成日時：　2008/10/05
    '*　変更履歴：
    '***************************************************************
    Public Function CheckBoxPoint(ByVal Cx As Single, ByVal Cy As Single, ByVal CIFlg As Boolean, ByRef AFlg As Boolean) As Integer
        ' Hit-tests a preview click. Cx and Cy arrive as preview pixels; they become millimetres
        ' at pintPaperDPI and are divided by the zoom factor, so the tests run in template
        ' coordinates. Boxes are tested before bodies, so a box lying over a body wins. The result
        ' is the hit index or -1, and AFlg tells whether it is a body.
        Dim intBoxLast As Integer
        Dim Px As Integer
        Dim Py As Integer

        Dim intBoxCnt As Integer '整数カウンタ
        Dim intBodyLast As Integer   '最後のボディ
        Dim BoxIndex As Integer
        '  **** CODE ****
        On Error GoTo ErrorExit

        ' ViewPar caches the zoom as a fraction. When it is still 0 it is read from the TB_PARLIST
        ' toolbar text, where Val keeps only the leading number, so 150% gives 1.5; MakeVBox fills
        ' it the same way.
        If ViewPar = 0.0# Then ViewPar = Val(pfrmPrevWin.ToolBar.Items("TB_PARLIST").Text) / 100

        '     座標計算
        Px = pobjMF.PixelToMill(Cx, pintPaperDPI) / ViewPar
        Py = pobjMF.PixelToMill(Cy, pintPaperDPI) / ViewPar
        ' -1 is the no-hit value, and AFlg starts False so a caller sees False unless a body is
        ' hit.
        BoxIndex = -1
        AFlg = False
        '全てのボックスを調べる
        intBoxCnt = 1
        Do
            If HPTCode.HPTForm.BoxSection(intBoxCnt).Cx = 0 Then Exit Do
            intBoxCnt += 1
        Loop
        intBoxLast = intBoxCnt - 1
        ' Boxes are scanned from the highest slot down and the first hit ends the search, so where
        ' boxes overlap the one with the larger index is returned.
        For intBoxCnt = intBoxLast To 1 Step -1
            With HPTCode.HPTForm.BoxSection(intBoxCnt)
                ' Each rectangle is widened by 2 mm on every side so thin boxes stay clickable: a
                ' box at X=10 with Cx=20 accepts Px from 8 to 32.
                If .X - 2 <= Px And .X + .Cx + 2 >= Px And .Y - 2 <= Py And .Y + .Cy + 2 >= Py Then
                    BoxIndex = intBoxCnt
                    Exit For
                End If
            End With
        Next
        If BoxIndex = -1 Then
            '全てのボディーボックスの位置を調べる
            intBoxCnt = 1
            Do
                If HPTCode.HPTForm.BodySection(intBoxCnt).AttachFlg = False Then Exit Do
                intBoxCnt += 1
            Loop
            ' intBodyLast is the number of attached bodies counted from slot 1. Bodies are tested
            ' from the last down, so overlapping bodies resolve to the higher number.
            intBodyLast = intBoxCnt - 1
            For intBoxCnt = intBodyLast To 1 Step -1
                With HPTCode.HPTForm.BodySection(intBoxCnt)
                    '指定位置にBoxがあるか？
                    If .X - 2 <= Px And .X + HPTCode.HPTForm.BodySection(1).Cx + 2 >= Px And .Y - 2 <= Py And .Y + HPTCode.HPTForm.BodySection(1).Cy + 2 >= Py Then
                        BoxIndex = intBoxCnt
                        Exit For
                    End If
                End With
            Next
            If BoxIndex <> -1 Then
                AFlg = True
            End If
        End If
        ' With CIFlg set the hit becomes the current selection: a body hit clears the box
        ' selection and any other result clears the body selection, so a miss leaves both at -1.
        ' With CIFlg False the selection is left alone.
        If CIFlg = True Then
            If AFlg = True Then
                ActiveBodyIndex = BoxIndex
                ActiveBoxIndex = -1
            Else
                ActiveBodyIndex = -1
                ActiveBoxIndex = BoxIndex
            End If
        End If
        CheckBoxPoint = BoxIndex
        Exit Function
' On error the call is logged and the function ends without assigning its result, so the caller
' receives 0 rather than -1.
ErrorExit:
        pobjMF.InfoErrorLog("HC:CBP(" & Err.Number & ":" & Err.Description & ")")
    End Function

    '***************************************************************
    '*　関数名：　SaveHPT2
    '*　機能：　テンプレートを保存する
    '*　戻り値：　なし
    '*　機能説明：
    '*　備考：　NewNameには拡張子を含まない
    '*　作成日時：　2007/09/24
    '*　変更履歴：
    '***************************************************************
    Public Sub SaveHPT2(ByVal NewName As String)
        ' Writes the in-memory template to pstrTemplatePath\NewName.hpt key by key through
        ' SetValue. WQFlg True marks values that are wrapped in quotes by PlusWQ, such as names,
        ' comments and words. Numbers and 1/0 flags are written bare.
        Dim dblFRET As Double
        Dim Buffer As String
        Dim BoxIndex As Integer
        Dim Wstr As String
        Dim BodyIndex As Integer
        Dim Section As String   'セクション
        Dim wintCnt As Integer
        '  **** CODE ****
        On Error GoTo ErrorExit

        'まずは保存先をセット
        Buffer = pstrTemplatePath & "\" & NewName & ".hpt"

        '既存のファイルを削除
        If pobjMF.FileCheck(Buffer, dblFRET) = True Then
            ' Deleting first matters because the INI writer only replaces or adds keys; without
            ' it, a template that lost boxes or bodies would keep their old sections in the file.
            pobjMF.FileDelete(Buffer, MyFunction.FILEDELETEMODE.NoMessage)
        End If

        '***全てのセクションを調べる***************************************
        'デバイス

        SetValue("Device", "Printer", HPTCode.HPTForm.DeviceSection.Printer, Buffer, True)
        SetValue("Device", "PaperSize", HPTCode.HPTForm.DeviceSection.PaperSize, Buffer, True)
        SetValue("Device", "PaperBin", HPTCode.HPTForm.DeviceSection.PaperBin, Buffer, True)
        SetValue("Device", "Orientation", HPTCode.HPTForm.DeviceSection.Orientation, Buffer, False)
        SetValue("Device", "PrintQuality", HPTCode.HPTForm.DeviceSection.PrintQuality, Buffer, False)
        SetValue("Device", "PrintQualityY", HPTCode.HPTForm.DeviceSection.PrintQualityY, Buffer, False)
        SetValue("Device", "ColorMode", HPTCode.HPTForm.DeviceSection.ColorMode, Buffer, False)
        SetValue("Device", "PageOrder", HPTCode.HPTForm.DeviceSection.PageOrder, Buffer, False)
        ' Booleans are stored as 1 or 0, and LoadHPT reads them back by testing for exactly 1.
        If HPTCode.HPTForm.DeviceSection.ReversePageOrder = True Then
            SetValue("Device", "ReversePageOrder", 1, Buffer, False)
        Else
            SetValue("Device", "ReversePageOrder", 0, Buffer, False)
        End If
        If HPTCode.HPTForm.DeviceSection.RealPageFlg = True Then
            SetValue("Device", "PageNoRelative", 1, Buffer, False)
        Else
            SetValue("Device", "PageNoRelative", 0, Buffer, False)
        End If
        ' Line breaks in the comment become the two characters \n so the value fits on one INI
        ' line; LoadHPT reverses this with ChangeCrLf.
        SetValue("Device", "Comment", ChangeCrLf2(HPTCode.HPTForm.DeviceSection.Comment), Buffer, True)
        ' DevMode keys are written as DevMode0, DevMode1 and so on up to the first empty entry,
        ' and none are written when the first is empty. LoadHPT reads them back in the same order
        ' and stops at the first missing number, so the numbering must stay contiguous.
        If HPTCode.HPTForm.DeviceSection.DevMode(0) <> "" Then
            For wintCnt = 0 To UBound(HPTCode.HPTForm.DeviceSection.DevMode) - 1
                If HPTCode.HPTForm.DeviceSection.DevMode(wintCnt) = "" Then
                    Exit For
                End If
                SetValue("Device", "DevMode" & wintCnt, HPTCode.HPTForm.DeviceSection.DevMode(wintCnt), Buffer, False)
            Next

        End If
        SetValue("Device", "PrintMode", HPTCode.HPTForm.DeviceSection.PrintMode, Buffer, False)
        SetValue("Device", "OpenMode", HPTCode.HPTForm.DeviceSection.OpenMode, Buffer, False)
        If HPTCode.HPTForm.DeviceSection.Cover = True Then
            SetValue("Device", "Cover", 1, Buffer, False)
        Else
            SetValue("Device", "Cover", 0, Buffer, False)
        End If

        'ボディ
        '   ボディセクションの数 
        Section = ""
        ' Bodies are written from slot 1 until the first slot with AttachFlg False. Slot 1 becomes
        ' [Body] and slot n becomes [Bodyn].
        For BodyIndex = 1 To MAX_BODYCOUNT

            If HPTCode.HPTForm.BodySection(BodyIndex).AttachFlg = False Then
                Exit For
            Else
                If BodyIndex = 1 Then
                    Section = "Body"
                Else
                    Section = "Body" & BodyIndex
                End If
                ' Every body writes x and y, but only slot 1 writes size, font and print options,
                ' because LoadHPT reads only x and y for [Bodyn].
                SetValue(Section, "x", HPTCode.HPTForm.BodySection(BodyIndex).X, Buffer, False)
                SetValue(Section, "y", HPTCode.HPTForm.BodySection(BodyIndex).Y, Buffer, False)
                If BodyIndex = 1 Then
                    SetValue(Section, "cx", HPTCode.HPTForm.BodySection(BodyIndex).Cx, Buffer, False)
                    SetValue(Section, "cy", HPTCode.HPTForm.BodySection(BodyIndex).Cy, Buffer, False)
                    SetValue(Section, "fontname", HPTCode.HPTForm.BodySection(BodyIndex).FontName, Buffer, True)
                    SetValue(Section, "fontsize", HPTCode.HPTForm.BodySection(BodyIndex).FontSize, Buffer, False)
                    If HPTCode.HPTForm.BodySection(BodyIndex).PrintStyle = True Then
                        SetValue(Section, "printstyle", 1, Buffer, False)
                    Else
                        SetValue(Section, "printstyle", 0, Buffer, False)
                    End If
                    If HPTCode.HPTForm.BodySection(BodyIndex).PrintSymbol = True Then
                        SetValue(Section, "printsymbol", 1, Buffer, False)
                    Else
                        SetValue(Section, "printsymbol", 0, Buffer, False)
                    End If
                    If HPTCode.HPTForm.BodySection(BodyIndex).PrintLineno = True Then
                        SetValue(Section, "printlineno", 1, Buffer, False)
                    Else
                        SetValue(Section, "printlineno", 0, Buffer, False)
                    End If
                    If HPTCode.HPTForm.BodySection(BodyIndex).PrintBackColor = True Then
                        SetValue(Section, "printbackcolor", 1, Buffer, False)
                    Else
                        SetValue(Section, "printbackcolor", 0, Buffer, False)
                    End If
                    If HPTCode.HPTForm.BodySection(BodyIndex).PrintFileName = True Then
                        SetValue(Section, "printfilename", 1, Buffer, False)
                    Else
                        SetValue(Section, "printfilename", 0, Buffer, False)
                    End If
                    If HPTCode.HPTForm.BodySection(BodyIndex).PrintPageNo = True Then
                        SetValue(Section, "printpageno", 1, Buffer, False)
                    Else
                        SetValue(Section, "printpageno", 0, Buffer, False)
                    End If
                    SetValue(Section, "LineFeed", HPTCode.HPTForm.BodySection(BodyIndex).LineFeed, Buffer, False)
                    SetValue(Section, "Column", HPTCode.HPTForm.BodySection(BodyIndex).Column, Buffer, False)
                    SetValue(Section, "ColumnInterval", HPTCode.HPTForm.BodySection(BodyIndex).ColumnSpan, Buffer, False)
                    SetValue(Section, "Orikaeshi", HPTCode.HPTForm.BodySection(BodyIndex).OrikaesiMode, Buffer, False)
                    ' 20 is written as an empty value: on load an empty OrikaeshiSpec falls back
                    ' to the default 20, so the number survives the round trip.
                    If HPTCode.HPTForm.BodySection(BodyIndex).OrikaesiSpan = 20 Then
                        SetValue(Section, "OrikaeshiSpec", "", Buffer, False)
                    Else
                        SetValue(Section, "OrikaeshiSpec", HPTCode.HPTForm.BodySection(BodyIndex).OrikaesiSpan, Buffer, False)
                    End If
                    SetValue(Section, "Tategaki", HPTCode.HPTForm.BodySection(BodyIndex).Tategaki, Buffer, False)
                End If
            End If
        Next

        'ボックス
        For BoxIndex = 1 To MAX_BOXCOUNT
            ' Boxes are written from slot 1 until the first slot whose Cx and Cy are both 0, and
            ' slot n becomes [Boxn], so the section numbers stay contiguous. MakeVBox treats the
            ' same all-zero size as an empty slot.
            If HPTCode.HPTForm.BoxSection(BoxIndex).Cx = 0 And HPTCode.HPTForm.BoxSection(BoxIndex).Cy = 0 Then
                Exit For
            End If
            Section = "Box" & BoxIndex
            SetValue(Section, "x", HPTCode.HPTForm.BoxSection(BoxIndex).X, Buffer, False)
            SetValue(Section, "y", HPTCode.HPTForm.BoxSection(BoxIndex).Y, Buffer, False)
            SetValue(Section, "cx", HPTCode.HPTForm.BoxSection(BoxIndex).Cx, Buffer, False)
            SetValue(Section, "cy", HPTCode.HPTForm.BoxSection(BoxIndex).Cy, Buffer, False)

            ' Alignment numbers 0, 1, 2 map to left, center, right, and vertical alignment to top,
            ' center, bottom. Any other number is saved as the first word, which matches the
            ' loader's fallback to 0.
            Select Case HPTCode.HPTForm.BoxSection(BoxIndex).Align
                Case 0
                    Wstr = "left"
                Case 1
                    Wstr = "center"
                Case 2
                    Wstr = "right"
                Case Else
                    Wstr = "left"
            End Select
            SetValue(Section, "align", Wstr, Buffer, True)
            Select Case HPTCode.HPTForm.BoxSection(BoxIndex).Valign
                Case 0
                    Wstr = "top"
                Case 1
                    Wstr = "center"
                Case 2
                    Wstr = "bottom"
                Case Else
                    Wstr = "top"
            End Select
            SetValue(Section, "valign", Wstr, Buffer, True)
            If HPTCode.HPTForm.BoxSection(BoxIndex).Multiline = True Then
                SetValue(Section, "multiline", 1, Buffer, False)
            Else
                SetValue(Section, "multiline", 0, Buffer, False)
            End If
            If HPTCode.HPTForm.BoxSection(BoxIndex).Wordbreak = True Then
                SetValue(Section, "wordbreak", 1, Buffer, False)
            Else
                SetValue(Section, "wordbreak", 0, Buffer, False)
            End If
            ' The six keywords are written without quotes and any other text with quotes added by
            ' PlusWQ. Both pass through ChangeCrLf2 first, so a multi-line text stays on one INI
            ' line.
            Select Case HPTCode.HPTForm.BoxSection(BoxIndex).Text
                Case "filename", "basename", "directory", "pagenum", "date", "timestamp"
                    '特殊用語
                    SetValue(Section, "text", ChangeCrLf2(HPTCode.HPTForm.BoxSection(BoxIndex).Text), Buffer, False)
                Case Else
                    '通常文字
                    SetValue(Section, "text", ChangeCrLf2(HPTCode.HPTForm.BoxSection(BoxIndex).Text), Buffer, True)
            End Select
            SetValue(Section, "format", HPTCode.HPTForm.BoxSection(BoxIndex).Format, Buffer, True)
            SetValue(Section, "fontname", HPTCode.HPTForm.BoxSection(BoxIndex).FontName, Buffer, True)
            SetValue(Section, "fontsize", HPTCode.HPTForm.BoxSection(BoxIndex).FontSize, Buffer, False)
            SetValue(Section, "fontcharset", HPTCode.HPTForm.BoxSection(BoxIndex).FontCharSet, Buffer, False)
            If HPTCode.HPTForm.BoxSection(BoxIndex).FontEx Then
                SetValue(Section, "fontex", 1, Buffer, False)
            Else
                SetValue(Section, "fontex", 0, Buffer, False)
            End If
            ' Font flags are joined with + in a fixed order and the trailing + is cut, so bold
            ' plus underline gives bold+underline. No flags give an empty string, which PlusWQ
            ' turns into a pair of quotes.
            Wstr = ""
            If HPTCode.HPTForm.BoxSection(BoxIndex).FontBold Then
                Wstr = Wstr & "bold+"
            End If
            If HPTCode.HPTForm.BoxSection(BoxIndex).FontItalic Then
                Wstr = Wstr & "italic+"
            End If
            If HPTCode.HPTForm.BoxSection(BoxIndex).FontUnderline Then
                Wstr = Wstr & "underline+"
            End If
            If HPTCode.HPTForm.BoxSection(BoxIndex).FontSuperbold Then
                Wstr = Wstr & "superbold+"
            End If
            If HPTCode.HPTForm.BoxSection(BoxIndex).FontWhiteout Then
                Wstr = Wstr & "whiteout+"
            End If
            If Right(Wstr, 1) = "+" Then
                Wstr = Left(Wstr, Len(Wstr) - 1)
            End If
            SetValue(Section, "fontstyle", Wstr, Buffer, True)
            ' BGMode True means transparent; the loader maps transparent back to True and every
            ' other word to False.
            If HPTCode.HPTForm.BoxSection(BoxIndex).BGMode = True Then
                Wstr = "transparent"
            Else
                Wstr = "opaque"
            End If
            SetValue(Section, "bgmode", Wstr, Buffer, False)
            SetValue(Section, "bgcolor", HPTCode.HPTForm.BoxSection(BoxIndex).BGColor, Buffer, False)
            SetValue(Section, "frameline", HPTCode.HPTForm.BoxSection(BoxIndex).FrameLine, Buffer, False)
            SetValue(Section, "framecolor", HPTCode.HPTForm.BoxSection(BoxIndex).FrameColor, Buffer, False)
            SetValue(Section, "textcolor", HPTCode.HPTForm.BoxSection(BoxIndex).TextColor, Buffer, False)
        Next
        '我に返る
        System.Windows.Forms.Application.DoEvents()
        Exit Sub
' A failing key is logged with the template name, and Resume Next carries on with the next
' statement, so one bad value still leaves the rest of the file written.
ErrorExit:
        pobjMF.InfoErrorLog("HC:SHPT2(" & NewName & ") ErrNo=" & Err.Number & ":" & Err.Description)
        Err.Clear()
        Resume Next
    End Sub

    ''' <summary>
    ''' Turns every CRLF pair into the two characters \n, so a, CRLF, b becomes a\nb. The search
    ''' restarts from position 1 each pass, which ends because the replacement contains no CRLF. A
    ''' lone CR or LF is left as it is.
    ''' </summary>
    Private Function ChangeCrLf2(ByVal BaseString As String) As String
        Dim ActiveMI As Short
        Dim BufferWstr As String

        '  **** CODE ****
        '    0a 13は同じ
        BufferWstr = BaseString
        ActiveMI = 0
        Do
            ActiveMI = InStr(1, BufferWstr, vbCrLf, CompareMethod.Text)
            If ActiveMI = 0 Then Exit Do
            BufferWstr = Left(BufferWstr, ActiveMI - 1) & "\n" & Mid(BufferWstr, ActiveMI + 2)
        Loop
        ChangeCrLf2 = BufferWstr
    End Function

    ''' <summary>
    ''' Brings in-memory edits into the preview by saving, reloading, fixing the page number and
    ''' redrawing the paper and selection frame. There is no error handler, so an exception, such as
    ''' non-numeric text in the page box, reaches the caller and the wait cursor is not reset.
    ''' </summary>
    Public Function RefreshPreview() As Boolean
        Dim FrameShowMode As Integer
        Dim PageCount As Short
        Dim wintValue As Integer
        Dim OldWstr As String
        '  **** CODE ****
        pbolRefFlg = True

        OldWstr = pfrmPrevWin.Text
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The save must come first: LoadHPT begins with ClearHPT, so anything not on disk is lost.
        ' The NEWREAD reload is what pushes the new state onto the undo buffer. LoadHPT reads
        ' pobjHM.PrintTemplate while SaveHPT2 builds its path from PrintTemplateName, so both must
        ' name the same file for the reload to see the save.
        pobjHPT.SaveHPT2(pobjHM.PrintTemplateName)
        pobjHPT.LoadHPT(pobjHM.PrintTemplate, HPTREADMODE.NEWREAD)
        '   ページの総数を求める
        PageCount = pobjHM.GetPageCount
        ' When PrintPage is 0 the page limit follows the new page total.
        If HPTCode.HPTForm.DeviceSection.PrintPage = 0 Then
            pintMaxPage = PageCount
        End If
        '２自治体のチェック
        '   表示ページが総数よりおおきかったら総数に合わせる
        wintValue = pfrmPrevWin.ToolBar.Items("TB_PAGENO").Text
        ' The page box text is converted implicitly to an Integer. When the template now yields
        ' fewer pages, the shown page is clamped: with 8 pages and 12 shown, both the box and
        ' pintAPage become 8.
        If PageCount < wintValue Then
            wintValue = PageCount
            pfrmPrevWin.ToolBar.Items("TB_PAGENO").Text = wintValue
            pintAPage = wintValue
        End If
        '   patpageとかページの総数を更新
        ChangeStatusPagePanel()
        '　規定のデバイスにセット
        Call pobjPRINTER.CreatePaper(HPTCode.HPTForm.DeviceSection.PaperWidthMM, HPTCode.HPTForm.DeviceSection.PaperHeightMM, wintValue)
        'ページが変わったのでボディラインを消す
        'ラインの再描画
        If pfrmPrevWin.VBarTop.Visible = True Then
            FrameShowMode = SBLSM.Show
        Else
            FrameShowMode = SBLSM.Hide
        End If
        ' The selection frame keeps its current visibility, Show when the top bar is visible and
        ' Hide otherwise. It is redrawn for the selected body if one is selected, else for the
        ' selected box, and not at all when both are -1.
        If pobjHPT.ActiveBodyIndex <> -1 Then
            Call ShowBoxLine(pobjHPT.ActiveBodyIndex, FrameShowMode, True)
        ElseIf pobjHPT.ActiveBoxIndex <> -1 Then
            Call ShowBoxLine(pobjHPT.ActiveBoxIndex, FrameShowMode, False)
        End If
        ' Paper is redrawn last, after CreatePaper, so it uses the new paper and the reloaded
        ' template.
        pfrmPrevWin.Paper.Refresh()
        RefreshPreview = True

        ' The cursor is restored only on this normal path; RefreshPreview always returns True when
        ' it gets here.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


        '    ＯＫ
    End Function

    '***************************************************************
    '*　関数名：　DeleteBoxSection
    '*　機能：　指定のボックスを削除する
    '*　戻り値：　なし
    '*　機能説明：
    '*　備考：　
    '*　作成日時：　2007/12/18
    '*　変更履歴：
    '***************************************************************
    Public Sub DeleteBoxSection(ByVal BoxIndex As Integer, ByVal BodyFlg As Boolean)
        ' Removes one body or box and closes the gap by shifting the later entries down one slot.
        ' It then clears the selection and calls RefreshPreview, which saves and reloads the
        ' template and records an undo step.
        Dim I As Integer
        Dim WintBuff As Integer
        Dim BoxCnt As Integer
        Dim TotalCnt As Integer
        '  **** CODE ****
        On Error GoTo ErrorExit

        BoxCnt = 0
        '前もってクリア
        If BodyFlg = True Then
            '   指定のボックスより先がなかったら退場
            If BoxIndex = 1 Then
                ' Body 1 is the [Body] section that carries size and font for every body, so it is
                ' not removed here.
                Exit Sub
            End If
            '何箇所ボディがあるか確認
            BoxCnt = 1
            Do
                If HPTCode.HPTForm.BodySection(BoxCnt).AttachFlg = False Then Exit Do
                BoxCnt += 1
            Loop
            ' TotalCnt is the number of attached bodies, counted from slot 1 up to the first
            ' detached one.
            TotalCnt = BoxCnt - 1
            pobjMF.InfoErrorLog("HC:DBS(MI=" & TotalCnt & ":" & HPTCode.HPTForm.BodySection.Length & ")")
            '   先にクリア
            With HPTCode.HPTForm.BodySection(BoxIndex)
                .X = 0
                .Y = 0
                .AttachFlg = False
            End With
            '情報収集
            pobjMF.InfoErrorLog("HC:DBS(BI=" & BoxIndex & ")")
            ' Entries other than BoxIndex are copied down in order. With three bodies and BoxIndex
            ' 2, slot 2 takes body 3, and slot 3 is cleared below, leaving bodies 1 and 3.
            ' Clearing the target first keeps none of its values in the result.
            BoxCnt = 1
            For I = 1 To TotalCnt
                '消すべき箇所はない
                If BoxIndex <> I Then
                    HPTCode.HPTForm.BodySection(BoxCnt) = HPTCode.HPTForm.BodySection(I)
                    BoxCnt += 1
                End If
            Next
            pobjMF.InfoErrorLog("HC:DBS(I=" & TotalCnt & ")")
            '最後のを空欄に 
            With HPTCode.HPTForm.BodySection(TotalCnt)
                ' After the shift the old last slot duplicates the entry before it, so it is
                ' detached; only X, Y and AttachFlg are reset, and BodyCount and SaveHPT2 stop one
                ' slot earlier.
                .X = 0
                .Y = 0
                .AttachFlg = False
            End With

            pobjMF.InfoErrorLog("HC:DBS(BS1=" & HPTCode.HPTForm.BodySection(1).AttachFlg & ")")
            pobjMF.InfoErrorLog("HC:DBS(BS2=" & HPTCode.HPTForm.BodySection(2).AttachFlg & ")")
            pobjMF.InfoErrorLog("HC:DBS(BS3=" & HPTCode.HPTForm.BodySection(3).AttachFlg & ")")
            '---------------------------------------------------ボディここまで
        Else
            'パラメーター更新

            BoxCnt = 1
            ' The box count comes from the cx keys of the file at pobjHM.PrintTemplate, not from
            ' memory, so it reflects the last saved state. Counting stops at the first [Boxn]
            ' whose cx is missing or 0. GetValue rounds cx into the Integer, so a cx of 0.4 would
            ' also end the count.
            Do
                Call GetValue("Box" & BoxCnt, "cx", 0, WintBuff, pobjHM.PrintTemplate)
                If WintBuff = 0 Then
                    Exit Do
                End If
                BoxCnt += 1
            Loop
            TotalCnt = BoxCnt - 1
            TotalCnt = BoxCnt - 1
            '   先にクリア
            With HPTCode.HPTForm.BoxSection(BoxIndex)
                ' The removed box is blanked before compaction. Its font name is reset to Body 1's
                ' and its charset to 128, the same values ClearHPT gives an empty slot.
                .Align = 0
                .BGColor = ""
                .BGMode = Nothing
                .Cx = 0
                .Cy = 0
                .FontBold = False
                .FontCharSet = 128
                .FontItalic = False
                .FontName = HPTCode.HPTForm.BodySection(1).FontName
                .FontSize = 0
                .FontSuperbold = False
                .FontUnderline = False
                .FontWhiteout = False
                .Format = ""
                .FrameColor = ""
                .FrameLine = 0
                .Multiline = False
                .Text = ""
                .Valign = 0
                .Wordbreak = False
                .X = 0
                .Y = 0
                .FontEx = False
            End With
            ' Same compaction as for bodies: with four boxes and BoxIndex 1, slots 1 to 3 take
            ' boxes 2 to 4.
            BoxCnt = 1
            For I = 1 To TotalCnt
                '消すべき箇所はない
                If BoxIndex <> I Then
                    HPTCode.HPTForm.BoxSection(BoxCnt) = HPTCode.HPTForm.BoxSection(I)
                    BoxCnt += 1
                End If
            Next
            '最後のを空欄に
            With HPTCode.HPTForm.BoxSection(TotalCnt)
                ' The last slot duplicates the one before after the shift. Blanking it with Cx and
                ' Cy 0 makes it the end of the list for SaveHPT2, MoveBox and MakeVBox.
                .Align = 0
                .BGColor = ""
                .BGMode = Nothing
                .Cx = 0
                .Cy = 0
                .FontBold = False
                .FontCharSet = 128
                .FontItalic = False
                .FontName = HPTCode.HPTForm.BodySection(1).FontName
                .FontSize = 0
                .FontSuperbold = False
                .FontUnderline = False
                .FontWhiteout = False
                .Format = ""
                .FrameColor = ""
                .FrameLine = 0
                .Multiline = False
                .Text = ""
                .Valign = 0
                .Wordbreak = False
                .X = 0
                .Y = 0
                .FontEx = False
            End With
            '-----------------------------------------------------ボックスここまで
        End If

        ' After compaction the selection indexes would point at shifted entries, so both are
        ' cleared and the frame hidden before the preview is rebuilt.
        pobjHPT.ActiveBodyIndex = -1
        pobjHPT.ActiveBoxIndex = -1
        Call ShowBoxLine(-1, SBLSM.Hide, False)
        pobjHPT.RefreshPreview()
        Exit Sub
' Errors are logged and Resume Next continues with the next statement, so a failed step does not
' stop the refresh at the end.
ErrorExit:
        pobjMF.InfoErrorLog("HC:DBS(" & Err.Number & ":" & Err.Description & ")")
        Err.Clear()
        Resume Next
    End Sub


    '***************************************************************
    '*　関数名：　MakeVBox
    '*　機能：　選択枠を表示する
    '*　戻り値：　なし
    '*　機能説明：
    '*　備考：　AFlgがTrueならボディ、Falseならボックス
    '*　作成日時：　2007/09/20
    '*　変更履歴：
    '***************************************************************
    Public Sub MakeVBox(ByVal BoxIndex As Integer, ByVal AFlg As Boolean)
        ' Positions the four one-pixel bars VBarTop, VBarLeft, VBarRight and VBarBottom of
        ' pfrmPrevWin around a body or box. It converts millimetres to preview pixels at
        ' pintPaperDPI, scales by ViewPar, and shows the position in the status bar. On Error
        ' Resume Next skips any failing statement and lets the rest run.
        Dim BackupV As Boolean
        Dim Wstr As String

        On Error Resume Next
        '  **** CODE ****
        If BoxIndex < 0 Then Exit Sub

        '    初期化
        If ViewPar = 0.0# Then ViewPar = Val(pfrmPrevWin.ToolBar.Items("TB_PARLIST").Text) / 100

        If AFlg = True Then
            With pfrmPrevWin
                BackupV = .VBarTop.Visible
                ' The bars are hidden while they move and get their earlier visibility back
                ' afterwards, so this call never shows a frame that was hidden.
                If BackupV = True Then
                    .VBarTop.Visible = False
                    .VBarLeft.Visible = False
                    .VBarRight.Visible = False
                    .VBarBottom.Visible = False
                End If
                '    Top
                .VBarTop.Left = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.BodySection(BoxIndex).X - 1), pintPaperDPI) * ViewPar
                ' A body frame starts 1 mm left of and above the body and is Body 1's Cx or Cy
                ' plus 2 mm long, leaving 1 mm of space on every side; every body is framed with
                ' Body 1's size.
                .VBarTop.Top = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.BodySection(BoxIndex).Y - 1), pintPaperDPI) * ViewPar
                .VBarTop.Width = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.BodySection(1).Cx + 2), pintPaperDPI) * ViewPar
                .VBarTop.Height = 1

                '    Left
                .VBarLeft.Left = .VBarTop.Left
                .VBarLeft.Top = .VBarTop.Top
                .VBarLeft.Height = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.BodySection(1).Cy + 2), pintPaperDPI) * ViewPar
                .VBarLeft.Width = 1

                '   Right
                .VBarRight.Left = .VBarTop.Left + .VBarTop.Width - 1
                .VBarRight.Top = .VBarTop.Top
                .VBarRight.Height = .VBarLeft.Height
                .VBarRight.Width = 1

                '    Bottom
                .VBarBottom.Left = .VBarTop.Left
                ' The right and bottom bars sit one pixel inside the far edge, so the four bars
                ' meet in a closed rectangle exactly Width by Height pixels.
                .VBarBottom.Top = .VBarLeft.Top + .VBarLeft.Height - 1
                .VBarBottom.Width = .VBarTop.Width
                .VBarBottom.Height = 1

                .VBarTop.Visible = BackupV
                .VBarLeft.Visible = BackupV
                .VBarRight.Visible = BackupV
                .VBarBottom.Visible = BackupV
            End With
        Else
            '    選択がされていない時は退場
            If HPTCode.HPTForm.BoxSection(BoxIndex).Cx = 0 And HPTCode.HPTForm.BoxSection(BoxIndex).Cy = 0 Then Exit Sub

            With pfrmPrevWin
                BackupV = .VBarTop.Visible
                If BackupV = True Then
                    .VBarTop.Visible = False
                    .VBarLeft.Visible = False
                    .VBarRight.Visible = False
                    .VBarBottom.Visible = False
                End If
                '    Top
                .VBarTop.Left = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.BoxSection(BoxIndex).X - HPTCode.HPTForm.BoxSection(BoxIndex).FrameLine - 1), pintPaperDPI) * ViewPar
                ' A box frame is pushed out by the frame line width plus 1 mm on each side: with
                ' X=10 and FrameLine=1 it starts at 8 mm and is Cx+4 mm wide, so the bars stay
                ' outside the printed border.
                .VBarTop.Top = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.BoxSection(BoxIndex).Y - HPTCode.HPTForm.BoxSection(BoxIndex).FrameLine - 1), pintPaperDPI) * ViewPar
                .VBarTop.Width = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.BoxSection(BoxIndex).Cx + HPTCode.HPTForm.BoxSection(BoxIndex).FrameLine * 2 + 2), pintPaperDPI) * ViewPar
                .VBarTop.Height = 1

                '    Left
                .VBarLeft.Left = .VBarTop.Left
                .VBarLeft.Top = .VBarTop.Top
                .VBarLeft.Height = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.BoxSection(BoxIndex).Cy + HPTCode.HPTForm.BoxSection(BoxIndex).FrameLine * 2 + 2), pintPaperDPI) * ViewPar
                .VBarLeft.Width = 1

                '   Right
                .VBarRight.Left = .VBarTop.Left + .VBarTop.Width - 1
                .VBarRight.Top = .VBarTop.Top
                .VBarRight.Height = .VBarLeft.Height
                .VBarRight.Width = 1

                '    Bottom
                .VBarBottom.Left = .VBarTop.Left
                .VBarBottom.Top = .VBarLeft.Top + .VBarLeft.Height - 1
                .VBarBottom.Width = .VBarTop.Width
                .VBarBottom.Height = 1

                .VBarTop.Visible = BackupV
                .VBarLeft.Visible = BackupV
                .VBarRight.Visible = BackupV
                .VBarBottom.Visible = BackupV
            End With
        End If
        ' The status bar shows the position only while the frame is visible, and a hidden frame
        ' clears both panels. Body labels follow the section names, Body for slot 1 and Bodyn for
        ' the others, and a body's size shown is Body 1's.
        If pfrmPrevWin.VBarTop.Visible = True Then
            '表示か？
            ' 表示
            If AFlg Then
                If BoxIndex = 1 Then
                    Wstr = " Body "
                Else
                    Wstr = " Body" & BoxIndex & " "
                End If
                '通常
                With HPTCode.HPTForm.BodySection(BoxIndex)
                    pfrmPrevWin.StatusBar.Items("SelIndex").Text = Wstr
                    pfrmPrevWin.StatusBar.Items("MovePoint").Text = "x:" & .X & "mm " & "y:" & .Y & "mm " & "cx:" & HPTCode.HPTForm.BodySection(1).Cx & "mm " & "cy:" & HPTCode.HPTForm.BodySection(1).Cy & "mm "
                End With
            Else
                Wstr = " Box" & BoxIndex & " "
                '通常
                With HPTCode.HPTForm.BoxSection(BoxIndex)
                    pfrmPrevWin.StatusBar.Items("SelIndex").Text = Wstr
                    pfrmPrevWin.StatusBar.Items("MovePoint").Text = "x:" & .X & "mm " & "y:" & .Y & "mm " & "cx:" & .Cx & "mm " & "cy:" & .Cy & "mm "
                End With
            End If

        Else
            pfrmPrevWin.StatusBar.Items("SelIndex").Text = ""
            pfrmPrevWin.StatusBar.Items("MovePoint").Text = ""
        End If
    End Sub


    '***************************************************************
    '*　関数名：　MakeDammyHPT
    '*　機能：　印刷テンプレートのダミーを作る
    '*　戻り値：　なし
    '*　機能説明：
    '*　備考：　起動時の起動の終わりの準備段階
    '*　作成日時：　2007/05/17
    '*　変更履歴：　2009/04/17　プリンター名にカンマがあったらエラー問題対応
    '***************************************************************
    Public Sub MakeDammyHPT()
        ' Overwrites d.dpt in pstrHMP_TempDir with a template holding only [Device] Printer, the
        ' active printer name quoted by PlusWQ. Every other key takes the loader's defaults.
        Dim Wstr As String
        Dim DFilePath As String

        ' The file goes to pstrHMP_TempDir with a .dpt extension rather than to the template
        ' folder. It is written as Shift-JIS and is rewritten on every call.
        DFilePath = pstrHMP_TempDir & "\" & "d" & ".dpt" 'プレビュー用印刷テンプレート
        Wstr = ""
        '    デバイス
        Wstr = Wstr & "[Device]" & vbCrLf
        Wstr = Wstr & "Printer=" & PlusWQ(pobjPRINTER.ActivePrinterName) & vbCrLf
        pobjMF.FileWriteAll(DFilePath, Wstr, MyFunction.FILEENCODETYPE.SHIFTJIS)

    End Sub

    '***************************************************************
    '*　関数名：　LoadHPT
    '*　機能：　指定のテンプレートを読み込む
    '*　戻り値：　なし
    '*　機能説明：
    '*　備考：　起動時の起動の終わりの準備段階
    '*　作成日時：　2007/09/20
    '*　変更履歴：　2008/06/01 文字コードの指定を変更

    '***************************************************************
    Public Sub LoadHPT(ByVal TemplateFileName As String, Optional ByVal ReadMode As HPTREADMODE = HPTREADMODE.ORIGINAL)
        ' Fills HPTCode.HPTForm from one .hpt file. Device and body keys are read through GetValue
        ' and the INI API; box sections are parsed from the raw Shift-JIS text. The result is
        ' combined with printer metrics from a device context and page settings from the registry,
        ' and the printer object is set at the end.
        Dim Wstr As String
        Dim FontStyleLast As Short
        Dim DArray() As String
        Dim LArray() As String
        Dim FontArray() As String
        Dim Flg As Boolean
        Dim OPointA As Integer
        Dim SP As Short
        Dim BoxIndex As Short
        Dim k As Integer
        Dim DevModeIndex As Short
        Dim PageCount As Short

        Dim Section As String   'セクション
        Dim BodyIndex As Integer
        Dim Buffer As String

        '  **** CODE ****
        Buffer = ""
        OPointA = 0
        On Error GoTo ErrorExit

        '初期化
        Call ClearHPT()

        ' ClearHPT runs first so keys missing from this file fall back to cleared values instead
        ' of those of the template loaded before.
        Buffer = TemplateFileName      'ファイル名分離

        Select Case ReadMode
            ' ORIGINAL stores the file as the snapshot at the current ActiveBufferIndex and also
            ' in pstrOriginalBuffer; the index itself does not move.
            Case HPTREADMODE.ORIGINAL

                Wstr = pobjMF.FileReadAll(Buffer, MyFunction.FILEENCODETYPE.SHIFTJIS)
                pstrOriginalBuffer = Wstr
                parrHPTBuffer(ActiveBufferIndex) = pstrOriginalBuffer
            ' UNDO steps back one slot and writes that snapshot over the file, so the parsing
            ' below reads the earlier state. The caller must not undo at slot 0, and the toolbar
            ' button is disabled there. Redo is enabled whenever the next slot still holds a
            ' snapshot.
            Case HPTREADMODE.UNDO
                ActiveBufferIndex = ActiveBufferIndex - 1
                pobjMF.FileDelete(Buffer, MyFunction.FILEDELETEMODE.DeletePermanently)
                pobjMF.FileWriteAll(Buffer, parrHPTBuffer(ActiveBufferIndex), MyFunction.FILEENCODETYPE.SHIFTJIS)
                With pfrmPrevWin.ToolBar
                    If parrHPTBuffer(ActiveBufferIndex + 1) = "" Then .Items("TB_REDO").Enabled = False Else .Items("TB_REDO").Enabled = True
                    If ActiveBufferIndex = 0 Then .Items("TB_UNDO").Enabled = False Else .Items("TB_UNDO").Enabled = True
                End With
            ' REDO steps forward one slot and writes it over the file. Undo is then enabled; redo
            ' stays enabled only below slot 99 and while the following slot is not empty.
            Case HPTREADMODE.REDO
                ActiveBufferIndex = ActiveBufferIndex + 1
                pobjMF.FileDelete(Buffer, MyFunction.FILEDELETEMODE.DeletePermanently)
                pobjMF.FileWriteAll(Buffer, parrHPTBuffer(ActiveBufferIndex), MyFunction.FILEENCODETYPE.SHIFTJIS)
                With pfrmPrevWin.ToolBar
                    .Items("TB_UNDO").Enabled = True
                    If ActiveBufferIndex = 99 Then
                        .Items("TB_REDO").Enabled = False
                    ElseIf parrHPTBuffer(ActiveBufferIndex + 1) = "" Then
                        .Items("TB_REDO").Enabled = False
                    Else
                        .Items("TB_REDO").Enabled = True
                    End If
                End With
            ' NEWREAD appends the current file as a new snapshot. At slot 99, MoveBuffer first
            ' drops slot 0 and shifts the rest left, so the new state lands in slot 99 again;
            ' otherwise the index moves up one. ClearBuffer then empties every later slot: at
            ' index 3 with snapshots up to 5, the file goes to slot 4 and slot 5 is erased.
            Case HPTREADMODE.NEWREAD
                If ActiveBufferIndex = 99 Then
                    MoveBuffer()
                    ActiveBufferIndex = 99
                Else
                    ActiveBufferIndex = ActiveBufferIndex + 1
                End If
                Wstr = pobjMF.FileReadAll(Buffer, MyFunction.FILEENCODETYPE.SHIFTJIS)
                parrHPTBuffer(ActiveBufferIndex) = Wstr
                ClearBuffer(ActiveBufferIndex)
                With pfrmPrevWin.ToolBar
                    If parrHPTBuffer(ActiveBufferIndex + 1) = "" Then .Items("TB_REDO").Enabled = False Else .Items("TB_REDO").Enabled = True
                    If ActiveBufferIndex = 0 Then .Items("TB_UNDO").Enabled = False Else .Items("TB_UNDO").Enabled = True
                End With
        End Select
        '**** CODE ****
        '   アプリケーション
        'デバイス
        GetValue("Device", "Printer", "", HPTCode.HPTForm.DeviceSection.Printer, Buffer)
        ' Each GetValue writes into its field through a ByRef Object. The field's type picks the
        ' conversion, and a missing or empty key gives the default passed in.
        GetValue("Device", "PaperSize", "", HPTCode.HPTForm.DeviceSection.PaperSize, Buffer)
        GetValue("Device", "PaperBin", "", HPTCode.HPTForm.DeviceSection.PaperBin, Buffer)
        GetValue("Device", "Orientation", 0, HPTCode.HPTForm.DeviceSection.Orientation, Buffer)
        GetValue("Device", "PrintQuality", 0, HPTCode.HPTForm.DeviceSection.PrintQuality, Buffer)
        GetValue("Device", "PrintQualityY", 0, HPTCode.HPTForm.DeviceSection.PrintQualityY, Buffer)
        GetValue("Device", "ColorMode", 0, HPTCode.HPTForm.DeviceSection.ColorMode, Buffer)
        ' The comment is read into Wstr first so its \n sequences can be turned back into CRLF.
        GetValue("Device", "Comment", "", Wstr, Buffer)
        HPTCode.HPTForm.DeviceSection.Comment = ChangeCrLf(Wstr)
        ' OPointA is a scratch Integer reused for each 0/1 flag, and only exactly 1 counts as on.
        GetValue("Device", "PageNoRelative", 0, OPointA, Buffer)

        '印刷用ユーザーの特典で変更できる項目
        If OPointA = 1 Then
            HPTCode.HPTForm.DeviceSection.RealPageFlg = True
        Else
            HPTCode.HPTForm.DeviceSection.RealPageFlg = False
        End If
        ' When pintOwnerApp is 2, relative page numbering is off whatever the file says.
        If pintOwnerApp = 2 Then
            HPTCode.HPTForm.DeviceSection.RealPageFlg = False
        End If

        GetValue("Device", "PageOrder", 0, HPTCode.HPTForm.DeviceSection.PageOrder, Buffer)
        GetValue("Device", "ReversePageOrder", 0, OPointA, Buffer)
        If OPointA = 1 Then
            HPTCode.HPTForm.DeviceSection.ReversePageOrder = True
        Else
            HPTCode.HPTForm.DeviceSection.ReversePageOrder = False
        End If
        GetValue("Device", "ReverseMarginEvenPage", 0, OPointA, Buffer)
        If OPointA = 1 Then
            HPTCode.HPTForm.DeviceSection.ReverseMarginEvenPage = True
        Else
            HPTCode.HPTForm.DeviceSection.ReverseMarginEvenPage = False
        End If
        '↑不要

        '   テンプレートデバイスコンテキストの比較
        GetValue("Device", "DevMode0", "", Wstr, Buffer)
        ' DevMode keys are read only when DevMode0 holds text. Reading then goes in order until
        ' the first empty key or the array's last index minus one.
        If Wstr <> "" Then
            For DevModeIndex = 0 To UBound(HPTCode.HPTForm.DeviceSection.DevMode) - 1
                GetValue("Device", "DevMode" & DevModeIndex, "", Wstr, Buffer)
                If Wstr = "" Then
                    Exit For
                End If
                HPTCode.HPTForm.DeviceSection.DevMode(DevModeIndex) = Wstr
            Next


        End If
        ' PrintMode and OpenMode are copied as numbers with no range check; Cover is on only for
        ' exactly 1.
        GetValue("Device", "PrintMode", 0, HPTCode.HPTForm.DeviceSection.PrintMode, Buffer)
        GetValue("Device", "OpenMode", 0, HPTCode.HPTForm.DeviceSection.OpenMode, Buffer)
        GetValue("Device", "Cover", 0, OPointA, Buffer)
        If OPointA = 1 Then
            HPTCode.HPTForm.DeviceSection.Cover = True
        Else
            HPTCode.HPTForm.DeviceSection.Cover = False
        End If
        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
        pobjMF.RegSection = "Software\Evdeza\Valtebex\Conf"
        ' The print range comes from the registry, not the template. A StartPage of 0 is treated
        ' as 1. EndPage may stay 0 here and is fixed against the page count further down.
        HPTCode.HPTForm.DeviceSection.PrintPage = pobjMF.RegistoryGet("PrintPage", 0)
        HPTCode.HPTForm.DeviceSection.StartPage = pobjMF.RegistoryGet("StartPage", 0)
        If HPTCode.HPTForm.DeviceSection.StartPage = 0 Then HPTCode.HPTForm.DeviceSection.StartPage = 1
        HPTCode.HPTForm.DeviceSection.EndPage = pobjMF.RegistoryGet("EndPage", 0)
        '   デバイスコンテキストの作成
        If pbolDebugFlg = True Then
            ' In debug mode the printer handle comes from GetPrinterHDC with an empty name;
            ' otherwise it is the HDC value stored in the registry.
            OPointA = pobjMF.GetPrinterHDC("")
        Else
            OPointA = pobjMF.RegistoryGet("HDC", 0)
        End If


        ' Printer metrics are recomputed only when the handle differs from PrinterDC. With the
        ' same handle, whatever DeviceSection already holds for them is used as it is.
        If OPointA <> HPTCode.HPTForm.DeviceSection.PrinterDC Then
            '使用プリンターが違ったら初期化
            HPTCode.HPTForm.DeviceSection.PrinterDC = OPointA
            '   LPキャパの取得
            HPTCode.HPTForm.DeviceSection.LPX = GetDeviceCaps(HPTCode.HPTForm.DeviceSection.PrinterDC, LOGPIXELSX)
            HPTCode.HPTForm.DeviceSection.LPY = GetDeviceCaps(HPTCode.HPTForm.DeviceSection.PrinterDC, LOGPIXELSY)
            '   デバイスコンテキストの用紙のサイズの計算（ミリ間隔）
            HPTCode.HPTForm.DeviceSection.PaperHeightP = GetDeviceCaps(HPTCode.HPTForm.DeviceSection.PrinterDC, PHYSICALHEIGHT)
            HPTCode.HPTForm.DeviceSection.PaperWidthP = GetDeviceCaps(HPTCode.HPTForm.DeviceSection.PrinterDC, PHYSICALWIDTH)
            ' Each paper size goes from printer pixels to millimetres at the printer's LOGPIXELS,
            ' then to preview pixels at pintPaperDPI in the T fields. Millimetres are the unit the
            ' template coordinates use.
            HPTCode.HPTForm.DeviceSection.PaperHeightMM = pobjMF.PixelToMill(HPTCode.HPTForm.DeviceSection.PaperHeightP, HPTCode.HPTForm.DeviceSection.LPY)
            HPTCode.HPTForm.DeviceSection.PaperWidthMM = pobjMF.PixelToMill(HPTCode.HPTForm.DeviceSection.PaperWidthP, HPTCode.HPTForm.DeviceSection.LPX)
            HPTCode.HPTForm.DeviceSection.PaperHeightT = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.DeviceSection.PaperHeightMM), pintPaperDPI)
            HPTCode.HPTForm.DeviceSection.PaperWidthT = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.DeviceSection.PaperWidthMM), pintPaperDPI)

            '   デバイスコンテキストの最小マージンを設定
            ' Pixel座標
            HPTCode.HPTForm.DeviceSection.MinMarginLeftP = GetDeviceCaps(HPTCode.HPTForm.DeviceSection.PrinterDC, PHYSICALOFFSETX)
            HPTCode.HPTForm.DeviceSection.MinMarginTopP = GetDeviceCaps(HPTCode.HPTForm.DeviceSection.PrinterDC, PHYSICALOFFSETY)
            ' The right and bottom margins are what is left of the paper after the left or top
            ' offset and the extent from HORZRES and VERTRES. A width of 4960 px with an offset of 100
            ' and an extent of 4760 leaves 100 px on the right.
            HPTCode.HPTForm.DeviceSection.MinMarginRightP = HPTCode.HPTForm.DeviceSection.PaperWidthP - (HPTCode.HPTForm.DeviceSection.MinMarginLeftP + GetDeviceCaps(HPTCode.HPTForm.DeviceSection.PrinterDC, HORZRES))
            HPTCode.HPTForm.DeviceSection.MinMarginBottomP = HPTCode.HPTForm.DeviceSection.PaperHeightP - (HPTCode.HPTForm.DeviceSection.MinMarginTopP + GetDeviceCaps(HPTCode.HPTForm.DeviceSection.PrinterDC, VERTRES))
            '　　　ミリ座標
            HPTCode.HPTForm.DeviceSection.MinMarginLeftMM = pobjMF.PixelToMill(HPTCode.HPTForm.DeviceSection.MinMarginLeftP, HPTCode.HPTForm.DeviceSection.LPX)
            HPTCode.HPTForm.DeviceSection.MinMarginRightMM = pobjMF.PixelToMill(HPTCode.HPTForm.DeviceSection.MinMarginRightP, HPTCode.HPTForm.DeviceSection.LPX)
            HPTCode.HPTForm.DeviceSection.MinMarginTopMM = pobjMF.PixelToMill(HPTCode.HPTForm.DeviceSection.MinMarginTopP, HPTCode.HPTForm.DeviceSection.LPY)
            HPTCode.HPTForm.DeviceSection.MinMarginBottomMM = pobjMF.PixelToMill(HPTCode.HPTForm.DeviceSection.MinMarginBottomP, HPTCode.HPTForm.DeviceSection.LPY)
            HPTCode.HPTForm.DeviceSection.MinMarginLeftT = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.DeviceSection.MinMarginLeftMM), pintPaperDPI)
            HPTCode.HPTForm.DeviceSection.MinMarginRightT = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.DeviceSection.MinMarginRightMM), pintPaperDPI)
            HPTCode.HPTForm.DeviceSection.MinMarginTopT = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.DeviceSection.MinMarginTopMM), pintPaperDPI)
            HPTCode.HPTForm.DeviceSection.MinMarginBottomT = pobjMF.MillToPixel(CSng(HPTCode.HPTForm.DeviceSection.MinMarginBottomMM), pintPaperDPI)
            '   デバイスコンテキストより、現在のプリンター情報を取得する
            OPointA = GetDeviceCaps(HPTCode.HPTForm.DeviceSection.PrinterDC, BITSPIXEL)
            ' A BITSPIXEL of 1 marks a one-bit device and is treated as monochrome; any other
            ' depth counts as colour.
            If OPointA = 1 Then
                '白黒
                HPTCode.HPTForm.DeviceSection.IsColorPrint = False
            Else
                'カラー
                HPTCode.HPTForm.DeviceSection.IsColorPrint = True
            End If
        End If

        '《ボディ》
        '   ボディセクションの数 
        Section = ""
        ' [Body] is marked present and read in full, with defaults for missing keys. Further
        ' bodies are read only while their sections exist.
        For BodyIndex = 1 To MAX_BODYCOUNT
            If BodyIndex = 1 Then
                Section = "Body"
                '[Body]  セクションは存在するから存在する
                GetValue(Section, "x", 0, HPTCode.HPTForm.BodySection(BodyIndex).X, Buffer)
                GetValue(Section, "y", 0, HPTCode.HPTForm.BodySection(BodyIndex).Y, Buffer)
                GetValue(Section, "cx", 0, HPTCode.HPTForm.BodySection(BodyIndex).Cx, Buffer)
                GetValue(Section, "cy", 0, HPTCode.HPTForm.BodySection(BodyIndex).Cy, Buffer)
                GetValue(Section, "fontname", "", HPTCode.HPTForm.BodySection(BodyIndex).FontName, Buffer)
                GetValue(Section, "fontsize", 0, HPTCode.HPTForm.BodySection(BodyIndex).FontSize, Buffer)
                GetValue(Section, "printstyle", 0, OPointA, Buffer)
                If OPointA = 0 Then
                    HPTCode.HPTForm.BodySection(BodyIndex).PrintStyle = False
                Else
                    HPTCode.HPTForm.BodySection(BodyIndex).PrintStyle = True
                End If
                ' printsymbol and printlineno go straight into Boolean fields: a stored 1 converts
                ' to True, and a missing key gives the text False.
                GetValue(Section, "printsymbol", False, HPTCode.HPTForm.BodySection(BodyIndex).PrintSymbol, Buffer)
                GetValue(Section, "printlineno", False, HPTCode.HPTForm.BodySection(BodyIndex).PrintLineno, Buffer)
                GetValue(Section, "printbackcolor", 0, OPointA, Buffer)
                If OPointA = 0 Then
                    HPTCode.HPTForm.BodySection(BodyIndex).PrintBackColor = False
                Else
                    HPTCode.HPTForm.BodySection(BodyIndex).PrintBackColor = True
                End If
                GetValue(Section, "printfilename", 0, OPointA, Buffer)
                If OPointA = 0 Then
                    HPTCode.HPTForm.BodySection(BodyIndex).PrintFileName = False
                Else
                    HPTCode.HPTForm.BodySection(BodyIndex).PrintFileName = True
                End If
                GetValue(Section, "printpageno", 0, OPointA, Buffer)
                If OPointA = 0 Then
                    HPTCode.HPTForm.BodySection(BodyIndex).PrintPageNo = False
                Else
                    HPTCode.HPTForm.BodySection(BodyIndex).PrintPageNo = True
                End If
                '従みのがない場合ないけど
                GetValue(Section, "LineFeed", 0, HPTCode.HPTForm.BodySection(BodyIndex).LineFeed, Buffer)
                GetValue(Section, "Column", 1, HPTCode.HPTForm.BodySection(BodyIndex).Column, Buffer)
                ' A Column outside 1 to COLS_MAXCOLS, such as 0 or one past the limit, falls back
                ' to 1.
                If HPTCode.HPTForm.BodySection(BodyIndex).Column < 1 Then HPTCode.HPTForm.BodySection(BodyIndex).Column = 1
                If HPTCode.HPTForm.BodySection(BodyIndex).Column > COLS_MAXCOLS Then HPTCode.HPTForm.BodySection(BodyIndex).Column = 1
                GetValue(Section, "ColumnInterval", 10, HPTCode.HPTForm.BodySection(BodyIndex).ColumnSpan, Buffer)
                GetValue(Section, "Orikaeshi", 0, HPTCode.HPTForm.BodySection(BodyIndex).OrikaesiMode, Buffer)
                GetValue(Section, "OrikaeshiSpec", 20, HPTCode.HPTForm.BodySection(BodyIndex).OrikaesiSpan, Buffer)
                ' OrikaeshiSpec is kept within 20 to 1000: 0 becomes 20, and 1500 becomes 80
                ' rather than 1000.
                If HPTCode.HPTForm.BodySection(BodyIndex).OrikaesiSpan < 20 Then HPTCode.HPTForm.BodySection(BodyIndex).OrikaesiSpan = 20
                If HPTCode.HPTForm.BodySection(BodyIndex).OrikaesiSpan > 1000 Then HPTCode.HPTForm.BodySection(BodyIndex).OrikaesiSpan = 80
                GetValue(Section, "Tategaki", 0, HPTCode.HPTForm.BodySection(BodyIndex).Tategaki, Buffer)

                '存在するフラグ
                HPTCode.HPTForm.BodySection(BodyIndex).AttachFlg = True
            Else
                Section = "Body" & BodyIndex
                ' The presence of Bodyn is a case-insensitive substring search in the current
                ' snapshot text, not in the file, so it is correct only while
                ' parrHPTBuffer(ActiveBufferIndex) matches the file. Reading stops at the first
                ' missing number, so Body4 is ignored when Body3 is absent.
                If InStr(1, parrHPTBuffer(ActiveBufferIndex), Section, CompareMethod.Text) Then
                    GetValue(Section, "x", 0, HPTCode.HPTForm.BodySection(BodyIndex).X, Buffer)
                    GetValue(Section, "y", 0, HPTCode.HPTForm.BodySection(BodyIndex).Y, Buffer)
                    HPTCode.HPTForm.BodySection(BodyIndex).AttachFlg = True
                Else
                    HPTCode.HPTForm.BodySection(BodyIndex).AttachFlg = False
                    Exit For

                End If
            End If
        Next

        '《ボックス》
        Wstr = pobjMF.FileReadAll(Buffer, MyFunction.FILEENCODETYPE.SHIFTJIS)

        ' The text is split on CRLF and read line by line. Flg turns on at the first header
        ' starting with [box in any letter case and never turns off, so keys under any later
        ' non-box section are applied to the last box.
        DArray = Split(Wstr, vbCrLf)
        Flg = False
        For SP = 0 To UBound(DArray)
            ' ブランクなら飛ばす
            If DArray(SP) <> "" Then
                If LCase(Left(DArray(SP), 4)) = "[box" Then
                    'ボックスのセクション
                    Flg = True
                    Wstr = Mid(DArray(SP), 5)
                    ' The index comes from the header text: "[Box12]" gives "12]" after Mid(…, 5),
                    ' and 12 once the last character is dropped. It must lie in 0..100 to fit
                    ' BoxSection. If CShort fails, the error handler resumes on the next line and
                    ' BoxIndex keeps the previous number, so that section's keys overwrite the
                    ' previous box.
                    BoxIndex = CShort(Left(Wstr, Len(Wstr) - 1))
                ElseIf Flg = True Then
                    ' The line is split at its first "=" only, so a value may itself contain "=". A
                    ' non-blank line with no "=" has no LArray(1); the error handler skips that
                    ' assignment and parsing goes on.
                    LArray = Split(DArray(SP), "=", 2)
                    Select Case LCase(LArray(0))
                        Case "x"
                            ' x and y are raised to the printer's minimum left and top margins so
                            ' a box cannot start inside the unprintable edge: with a 4 mm margin,
                            ' x=3 becomes 4.
                            HPTCode.HPTForm.BoxSection(BoxIndex).X = CutQuote(LArray(1))
                            If HPTCode.HPTForm.BoxSection(BoxIndex).X < HPTCode.HPTForm.DeviceSection.MinMarginLeftMM Then HPTCode.HPTForm.BoxSection(BoxIndex).X = HPTCode.HPTForm.DeviceSection.MinMarginLeftMM
                        Case "y"
                            HPTCode.HPTForm.BoxSection(BoxIndex).Y = CutQuote(LArray(1))
                            If HPTCode.HPTForm.BoxSection(BoxIndex).Y < HPTCode.HPTForm.DeviceSection.MinMarginTopMM Then HPTCode.HPTForm.BoxSection(BoxIndex).Y = HPTCode.HPTForm.DeviceSection.MinMarginTopMM
                        Case "cx"
                            HPTCode.HPTForm.BoxSection(BoxIndex).Cx = CutQuote(LArray(1))
                        Case "cy"
                            HPTCode.HPTForm.BoxSection(BoxIndex).Cy = CutQuote(LArray(1))
                        Case "align"
                            ' Alignment words are compared in lower case, and anything unknown
                            ' becomes 0, the same fallback SaveHPT2 uses when writing.
                            Select Case LCase(CutQuote(LArray(1)))
                                Case "left"
                                    HPTCode.HPTForm.BoxSection(BoxIndex).Align = 0
                                Case "center"
                                    HPTCode.HPTForm.BoxSection(BoxIndex).Align = 1
                                Case "right"
                                    HPTCode.HPTForm.BoxSection(BoxIndex).Align = 2
                                Case Else
                                    HPTCode.HPTForm.BoxSection(BoxIndex).Align = 0
                            End Select
                        Case "valign"
                            Select Case LCase(CutQuote(LArray(1)))
                                Case "top"
                                    HPTCode.HPTForm.BoxSection(BoxIndex).Valign = 0
                                Case "center"
                                    HPTCode.HPTForm.BoxSection(BoxIndex).Valign = 1
                                Case "bottom"
                                    HPTCode.HPTForm.BoxSection(BoxIndex).Valign = 2
                                Case Else
                                    HPTCode.HPTForm.BoxSection(BoxIndex).Valign = 0
                            End Select
                        Case "multiline"
                            ' multiline and wordbreak go straight into their fields, so 1 and 0
                            ' become True and False by conversion.
                            HPTCode.HPTForm.BoxSection(BoxIndex).Multiline = CutQuote(LArray(1))
                        Case "wordbreak"
                            HPTCode.HPTForm.BoxSection(BoxIndex).Wordbreak = CutQuote(LArray(1))
                        Case "text"
                            ' Text is stored as CutQuote returns it: keywords and literal text
                            ' land in the same field, and ChangeCrLf is not applied to box text.
                            HPTCode.HPTForm.BoxSection(BoxIndex).Text = CutQuote(LArray(1))
                        Case "format"
                            HPTCode.HPTForm.BoxSection(BoxIndex).Format = CutQuote(LArray(1))
                        Case "fontname"
                            HPTCode.HPTForm.BoxSection(BoxIndex).FontName = CutQuote(LArray(1))
                        Case "fontsize"
                            HPTCode.HPTForm.BoxSection(BoxIndex).FontSize = CutQuote(LArray(1))
                        Case "fontcharset"
                            ' A blank fontcharset means 128. Otherwise Val keeps only the leading
                            ' number, so a non-numeric value gives 0.
                            If Trim(LArray(1)) = "" Then
                                HPTCode.HPTForm.BoxSection(BoxIndex).FontCharSet = 128
                            Else
                                HPTCode.HPTForm.BoxSection(BoxIndex).FontCharSet = Val(CutQuote(LArray(1)))
                            End If
                        Case "fontex"
                            ' fontex is on for any nonzero number.
                            HPTCode.HPTForm.BoxSection(BoxIndex).FontEx = Val(CutQuote(LArray(1))) <> 0
                        Case "fontstyle"
                            ' The raw value is split on +, and the five flags are reset first so
                            ' only the listed styles stay on. Tokens are trimmed and compared in
                            ' lower case, and unknown words are ignored: Bold + italic sets bold
                            ' and italic.
                            FontArray = Split(LArray(1), "+")
                            FontStyleLast = UBound(FontArray)
                            HPTCode.HPTForm.BoxSection(BoxIndex).FontBold = False
                            HPTCode.HPTForm.BoxSection(BoxIndex).FontItalic = False
                            HPTCode.HPTForm.BoxSection(BoxIndex).FontUnderline = False
                            HPTCode.HPTForm.BoxSection(BoxIndex).FontSuperbold = False
                            HPTCode.HPTForm.BoxSection(BoxIndex).FontWhiteout = False
                            If FontStyleLast <> -1 Then
                                For k = 0 To UBound(FontArray)
                                    Select Case LCase(Trim(CutQuote(FontArray(k))))
                                        Case "bold"
                                            HPTCode.HPTForm.BoxSection(BoxIndex).FontBold = True
                                        Case "italic"
                                            HPTCode.HPTForm.BoxSection(BoxIndex).FontItalic = True
                                        Case "underline"
                                            HPTCode.HPTForm.BoxSection(BoxIndex).FontUnderline = True
                                        Case "superbold"
                                            HPTCode.HPTForm.BoxSection(BoxIndex).FontSuperbold = True
                                        Case "whiteout"
                                            HPTCode.HPTForm.BoxSection(BoxIndex).FontWhiteout = True
                                    End Select
                                Next
                            End If

                        ' Only transparent gives True; opaque and anything else give False.
                        Case "bgmode"
                            Select Case LCase(CutQuote(LArray(1)))
                                Case "opaque"
                                    HPTCode.HPTForm.BoxSection(BoxIndex).BGMode = False
                                Case "transparent"
                                    HPTCode.HPTForm.BoxSection(BoxIndex).BGMode = True
                                Case Else
                                    HPTCode.HPTForm.BoxSection(BoxIndex).BGMode = False
                            End Select
                        Case "bgcolor"
                            HPTCode.HPTForm.BoxSection(BoxIndex).BGColor = CutQuote(LArray(1))
                        Case "frameline"
                            'ミリ指定１＝ミリ指定であり、小数点２位の単位をもつ
                            HPTCode.HPTForm.BoxSection(BoxIndex).FrameLine = CutQuote(LArray(1))
                        Case "framecolor"
                            HPTCode.HPTForm.BoxSection(BoxIndex).FrameColor = CutQuote(LArray(1))
                        Case "textcolor"
                            HPTCode.HPTForm.BoxSection(BoxIndex).TextColor = CutQuote(LArray(1))

                    End Select
                    Erase LArray
                End If
            End If
        Next

        pobjMF.InfoErrorLog("HPTCLS:LHPT(CHECK1)")
        '   滅密関数にHPT形式かテキスト形式化をセット SimpleModeのフラグをセット   
        pobjHMAPI.IniformDPIX = HPTCode.HPTForm.DeviceSection.LPX
        ' The printer DPI and paper size in printer pixels are handed to pobjHMAPI before the page
        ' count is taken below.
        pobjHMAPI.IniformDPIY = HPTCode.HPTForm.DeviceSection.LPY
        pobjHMAPI.PrintWidth = HPTCode.HPTForm.DeviceSection.PaperWidthP
        pobjHMAPI.PrintHeight = HPTCode.HPTForm.DeviceSection.PaperHeightP
        pobjMF.InfoErrorLog("HPTCLS:LHPT(CHECK2)")

        '   開始ページが総数よりおおきかったらスタートページに
        PageCount = pobjHM.GetPageCount
        ' The page range is checked against the template's page count. With 10 pages, a StartPage
        ' of 12 becomes 1, and an EndPage of 0, above 10, or below StartPage becomes 10, so
        ' StartPage 4 with EndPage 0 gives pages 4 to 10.
        If HPTCode.HPTForm.DeviceSection.StartPage > PageCount Then
            HPTCode.HPTForm.DeviceSection.StartPage = 1
        End If
        '   最終ページが総数よりおおきかったら総数に合わせる
        If HPTCode.HPTForm.DeviceSection.EndPage = 0 Or HPTCode.HPTForm.DeviceSection.EndPage > PageCount Or HPTCode.HPTForm.DeviceSection.StartPage > HPTCode.HPTForm.DeviceSection.EndPage Then
            HPTCode.HPTForm.DeviceSection.EndPage = PageCount
        End If
        HPTCode.HPTForm.DeviceSection.OffsetPageIndex = 0
        HPTCode.HPTForm.DeviceSection.RealTotalPage = 0
        ' Both correction values were reset to 0 just above, so they stay 0 unless relative
        ' numbering is on and PrintPage is 2. In that case numbering is shifted to the start of
        ' the range: for pages 3 to 7 the offset is 2 and the total is 5.
        If HPTCode.HPTForm.DeviceSection.RealPageFlg = True And HPTCode.HPTForm.DeviceSection.PrintPage = 2 Then
            '印字ページ数の補正を行う

            '   計測ページをずらすためのオフセット
            HPTCode.HPTForm.DeviceSection.OffsetPageIndex = HPTCode.HPTForm.DeviceSection.StartPage - 1
            '   全体のページ数を減らすための項
            HPTCode.HPTForm.DeviceSection.RealTotalPage = HPTCode.HPTForm.DeviceSection.EndPage - HPTCode.HPTForm.DeviceSection.StartPage + 1
        End If
        '　規定のデバイス名

        pobjPRINTER.SetPrinterObject(HPTCode.HPTForm.DeviceSection.Printer)   '印刷デバイスセット
        '    OK
        Exit Sub
' Resume Next continues after the failing statement, so a bad key or box header is logged and
' loading goes on; the printer object is still set at the end.
ErrorExit:
        pobjMF.InfoErrorLog("HPTCls:LoadHPT(" & TemplateFileName & ", " & ReadMode & ")")
        pobjMF.InfoErrorLog(Err.Number & ":" & Err.Description)
        Err.Clear()
        Resume Next
    End Sub


    '***************************************************************
    '*　関数名：　SetValue
    '*　機能：　文字データをiniファイルを書き込む
    '*　戻り値：　成功か失敗の真偽値
    '*　機能説明：
    '*　備考：　
    '*　　　　　
    '*　　　　　
    '*　作成日時：　
    '*　変更履歴：
    '***************************************************************
    Public Function SetValue( _
                 ByVal Section As String, _
                 ByVal key As String, _
                 ByVal Value As Object, _
                 ByVal FileName As String, _
                 ByVal WQFlg As Boolean _
                 ) As Boolean

        '--変数定義
        Dim intRet As Integer
        ' Writes one key through the INI API; WQFlg wraps the value in quotes through PlusWQ.
        ' Value is an Object and becomes text when passed to the String parameter, so numbers are
        ' written in their string form. The result is True only when the API reports success.
        Dim blnReturn As Boolean

        '返値設定
        blnReturn = False

        If WQFlg = True Then
            intRet = WritePrivateProfileString(Section, key, PlusWQ(Value), FileName)
        Else
            intRet = WritePrivateProfileString(Section, key, Value, FileName)
        End If

        If intRet = 0 Then
        Else
            blnReturn = True
        End If

        Return blnReturn
    End Function

    '***************************************************************
    '*　関数名：　PlusWQ
    '*　機能：　前後にダブルクォートの存在を保証する化
    '*　戻り値：　保証されている文字列
    '*　機能説明：
    '*　備考：　
    '*　作成日時：　2006
    '*　変更履歴：　　//2010.02.03
    '***************************************************************
    Private Function PlusWQ(ByVal BaseString As String) As String
        ' Trims the value and makes sure it starts and ends with a double quote: abc gives "abc",
        ' "abc gives "abc", and an empty or blank value gives "". Quotes inside the text are left
        ' alone. A value that is one quote character counts as already quoted at both ends and
        ' stays as it is.
        Dim Work As String

        Work = Trim(BaseString)
        If Len(Work) = 0 Then
            Work = Chr(34) & Chr(34)
        Else
            If Left(Work, 1) <> Chr(34) Then Work = Chr(34) & Work
            If Right(Work, 1) <> Chr(34) Then Work = Work & Chr(34)
        End If

        PlusWQ = Work
    End Function

    ''' <summary>
    ''' Reverse of ChangeCrLf2: each two-character \n becomes CRLF, so a\nb becomes a, CRLF, b.
    ''' CompareMethod.Text makes \N match as well, and every backslash followed by n in the stored
    ''' text is converted, not only those ChangeCrLf2 produced.
    ''' </summary>
    Public Function ChangeCrLf(ByVal BaseString As String) As String
        Dim ActiveMI As Integer
        Dim BufferWstr As String

        '  **** CODE ****
        '    0a 13は同じ
        BufferWstr = BaseString
        ActiveMI = 0
        Do
            ActiveMI = InStr(1, BufferWstr, "\n", CompareMethod.Text)
            If ActiveMI = 0 Then Exit Do
            BufferWstr = Left(BufferWstr, ActiveMI - 1) & vbCrLf & Mid(BufferWstr, ActiveMI + 2)
        Loop
        ChangeCrLf = BufferWstr
    End Function

    '***************************************************************
    '*　関数名：　GetValue
    '*　 機能：iniファイルを読み込むための関数
    '*　戻り値：　成功か失敗の真偽値
    '*　機能説明：
    '*　備考：　
    '*　　　　　
    '*　　　　　
    '*　作成日時：　
    '*　変更履歴：　2009.05.12　(Length - 1) を作ると落ちる為
    '***************************************************************
    Public Function GetValue( _
                ByVal Section As String, _
                ByVal key As String, _
                ByVal DefValue As Object, _
                ByRef buffer As Object, _
                ByVal FileName As String _
                ) As Boolean

        '--変数定義
        Dim DefValueStr As String
        ' Reads one key into buffer, converted to the type buffer already holds. The default is
        ' passed to the API as text, so a missing key comes back as that text and is converted
        ' like a real value. An empty value makes the API return 0 characters, which the first
        ' branch also maps to the default. The result is True only when some text came back.
        Dim blnReturn As Boolean
        Dim blnCheck As Boolean
        Dim lngRet As Integer
        Dim str As String
        Const Separator = vbNullChar
        Dim wstr As System.Text.StringBuilder


        '返値設定
        DefValueStr = ""
        blnCheck = False
        blnReturn = False

        '初期値設定
        DefValueStr = DefValue

        '文字列エリア生成
        wstr = New System.Text.StringBuilder(2048)

        '通常でiniファイル読み込み
        lngRet = GetPrivateProfileString(Section, key, DefValueStr, wstr, wstr.Capacity / 2, FileName)

        'エラー処理
        str = wstr.ToString
        ' The API is given half the builder's capacity, 1024 characters, so longer values come
        ' back cut to what fits. str is then cut to the returned count and again at the first null
        ' character.
        wstr = Nothing

        If lngRet = 0 Then
            ' Numeric targets go through CType to Integer, which rounds, so 11.9 becomes 12. A
            ' Boolean target accepts True, False or a number, where 0 is False. Other types, such
            ' as Single, receive the text and are converted when the ByRef argument is copied
            ' back.
            Select Case VarType(buffer)
                Case VariantType.Boolean
                    buffer = CType(DefValueStr, Boolean)
                Case VariantType.Short, VariantType.Integer
                    buffer = CType(DefValueStr, Integer)
                Case VariantType.String
                    buffer = DefValueStr
                Case Else
                    buffer = DefValueStr
            End Select
            blnCheck = False
        Else
            '値が取得できたのでbufferに移す
            str = Left(str, lngRet)
            'NULLをカット
            lngRet = InStr(str, Separator)
            If lngRet Then
                str = Left(str, lngRet - 1)
            End If

            Select Case VarType(buffer)
                Case VariantType.Boolean
                    buffer = CType(str, Boolean)
                Case VariantType.Short, VariantType.Integer
                    buffer = CType(str, Integer)
                Case VariantType.String
                    buffer = str
                Case Else
                    buffer = str
            End Select
            blnCheck = True
        End If

        'blnReturnをTrue値を設定
        blnReturn = blnCheck

        Return blnReturn
    End Function


    '***************************************************************
    '*　関数名：　ClearBuffer
    '*　機能：　パラメーターバッファをクリア
    '*　戻り値：　なし
    '*　機能説明：
    '*　作成日時：　2008/06/30
    '*　変更履歴：
    '***************************************************************
    Public Function ClearBuffer(ByVal Index As Integer) As Boolean

        ' Empties every snapshot after Index up to 99, which drops the redo states once a new one
        ' is pushed. The function never assigns its result, so it returns False.
        Dim lngReturn As Integer
        '  **** CODE ****
        For lngReturn = Index + 1 To 99
            parrHPTBuffer(lngReturn) = ""
        Next

    End Function

    Public Function MoveBuffer() As Boolean
        ' Drops snapshot 0 and shifts slots 1 to 99 down by one, leaving slot 99 empty for the
        ' next push. The copy goes through a local array before being written back. LoadHPT calls
        ' it only when ActiveBufferIndex is already 99.
        Dim I As Integer
        Dim Buffer(100) As String
        '  **** CODE ****
        For I = 0 To 98
            Buffer(I) = parrHPTBuffer(I + 1)
        Next
        Buffer(99) = ""
        For I = 0 To 99
            parrHPTBuffer(I) = Buffer(I)
        Next

    End Function

    '***************************************************************
    '*　関数名：　ClearHPT
    '*　機能：　印刷テンプレート用の情報を初期化する
    '*　戻り値：　なし
    '*　機能説明：印刷用解析部の初期化
    '*　備考：　起動後の起動の終わりの準備段階
    '*　作成日時：　2007/09/24
    '*　変更履歴：
    '***************************************************************
    Public Sub ClearHPT()
        ' Resets the shared template before each load. DeviceSection and HPTForm are initialized
        ' first, and then the fields are set explicitly. PrinterDC and the printer metrics derived
        ' from it are not among the fields set here.
        Dim I As Integer

        HPTCode.HPTForm.DeviceSection.Initialize()
        HPTCode.HPTForm.Initialize()
        '   デバイス
        HPTCode.HPTForm.DeviceSection.Printer = ""
        HPTCode.HPTForm.DeviceSection.PaperSize = ""                   'プリンターの用紙タイプ
        HPTCode.HPTForm.DeviceSection.PaperBin = "" 'プリンターのひっぱりだし位置
        HPTCode.HPTForm.DeviceSection.Orientation = 0                  '用紙の向き
        HPTCode.HPTForm.DeviceSection.PrintQuality = 0                     'ブリンター解像度X
        HPTCode.HPTForm.DeviceSection.PrintQualityY = 0  'ブリンター解像度Y
        HPTCode.HPTForm.DeviceSection.ColorMode = 0                             'プリンタールカラーか白黒か
        HPTCode.HPTForm.DeviceSection.LineFeed = 0
        HPTCode.HPTForm.DeviceSection.Comment = ""
        '印刷制御
        HPTCode.HPTForm.DeviceSection.PrintPage = 0
        HPTCode.HPTForm.DeviceSection.StartPage = 0
        HPTCode.HPTForm.DeviceSection.EndPage = 0
        HPTCode.HPTForm.DeviceSection.RealPageFlg = False
        HPTCode.HPTForm.DeviceSection.RealTotalPage = 0
        HPTCode.HPTForm.DeviceSection.OffsetPageIndex = 0
        HPTCode.HPTForm.DeviceSection.PageOrder = 0
        HPTCode.HPTForm.DeviceSection.ReversePageOrder = False
        ' DevMode slots are emptied up to the array's last index minus one, the same range
        ' SaveHPT2 and LoadHPT walk.
        For I = 0 To UBound(HPTCode.HPTForm.DeviceSection.DevMode) - 1
            HPTCode.HPTForm.DeviceSection.DevMode(I) = ""
        Next

        HPTCode.HPTForm.DeviceSection.PrintMode = 0
        HPTCode.HPTForm.DeviceSection.OpenMode = 0
        HPTCode.HPTForm.DeviceSection.Cover = False

        '   ボディ
        For I = 0 To MAX_BODYCOUNT
            ' Every body slot, including slot 0, is detached and given the spacing defaults
            ' LoadHPT also uses: Column 1 and OrikaesiSpan 20. FontName and FontSize are copied
            ' from Body 1, so Body 1 assigns them to itself and the other slots take its font.
            With HPTCode.HPTForm.BodySection(I)
                .X = 0 : .Y = 0 : .Cx = Nothing : .Cy = Nothing
                .FontName = HPTCode.HPTForm.BodySection(1).FontName : .FontSize = HPTCode.HPTForm.BodySection(1).FontSize
                .PrintStyle = False : .PrintBackColor = False : .PrintSymbol = False : .PrintLineno = False : .PrintFileName = False : .PrintPageNo = False
                .LineFeed = 0 : .Column = 1 : .ColumnSpan = 0 : .OrikaesiMode = 0 : .OrikaesiSpan = 20
                .AttachFlg = False
                .Tategaki = 0
            End With
        Next

        '   ボックス
        For I = 0 To MAX_BOXCOUNT
            ' Boxes are reset after bodies, so each box's font name is Body 1's as it stands after
            ' the loop above. FontCharSet 128 matches the blank-value default in LoadHPT, and Cx
            ' and Cy become 0, which marks the slot empty.
            With HPTCode.HPTForm.BoxSection(I)
                .Align = Nothing : .BGColor = "" : .BGMode = Nothing
                .Cx = Nothing : .Cy = Nothing : .FontBold = Nothing : .FontCharSet = 128 : .FontItalic = Nothing
                .FontName = HPTCode.HPTForm.BodySection(1).FontName : .FontSize = 0 : .FontSuperbold = Nothing
                .FontUnderline = Nothing : .FontWhiteout = Nothing : .Format = "" : .FrameColor = ""
                .FrameLine = 0 : .Multiline = Nothing : .Text = "" : .Valign = Nothing
                .Wordbreak = Nothing : .X = Nothing : .Y = Nothing
                .FontEx = False
            End With
        Next
        '    ＯＫ
    End Sub

    '***************************************************************
    '*　関数名：　MakeSampleHPT
    '*　機能：　テンプレート作成
    '*　戻り値：　なし
    '*　機能説明：
    '*　備考：　tSを起動するとtemplateフォルダがなければここに作る
    '*　　　　　書き込みの中の改行コードは\n\r
    '*　作成日時：　2008/03/05
    '*　変更履歴：　2008/10/09 サンプル項目追加
    '***************************************************************
    Public Sub MakeSampleHPT()
        ' Writes four more samples into pstrTemplatePath, each only when its file is missing. The
        ' first is a body-only layout. The others add numbered boxes with quoted values and with
        ' keyword texts such as date, pagenum and filename.
        Dim TempPath As String
        Dim wstr As String

        TempPath = ""
        wstr = ""

        '---標準印刷-----------------------
        '先に作っているのがある場合は作成しない
        TempPath = pstrTemplatePath & "\_標準印刷.hpt"
        ' The standard sample has no boxes and writes its values without quotes. The device and
        ' body keys are read through the INI API, which takes quoted and bare values alike.
        If pFileCls.CheckFile(TempPath) = False Then
            '新規作成
            wstr = wstr & "[Device]" & vbCrLf
            wstr = wstr & "PaperSize=A4" & vbCrLf
            wstr = wstr & "Comment=標準印刷テンプレート" & vbCrLf
            wstr = wstr & "[Body]" & vbCrLf
            wstr = wstr & "x=20" & vbCrLf
            wstr = wstr & "y=20" & vbCrLf
            wstr = wstr & "cx=170" & vbCrLf
            wstr = wstr & "cy=257" & vbCrLf
            wstr = wstr & "fontname=ＭＳ ゴシック" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "printbackcolor=0" & vbCrLf
            wstr = wstr & "printstyle=0" & vbCrLf
            wstr = wstr & "printsymbol=0" & vbCrLf
            wstr = wstr & "printfilename=1" & vbCrLf
            wstr = wstr & "printpageno=1" & vbCrLf
            wstr = wstr & "printlineno=0" & vbCrLf
            wstr = wstr & "LineFeed=0" & vbCrLf
            wstr = wstr & "Column=1" & vbCrLf
            wstr = wstr & "ColumnInterval=10" & vbCrLf
            wstr = wstr & "Orikaeshi=0" & vbCrLf
            wstr = wstr & "OrikaeshiSpec=20" & vbCrLf

            pFileCls.TextWriteAll(TempPath, wstr, FSCls.FILEENCODETYPE.SHIFTJIS)
            wstr = ""
            TempPath = ""

        End If
        '---見積書-----------------------
        TempPath = pstrTemplatePath & "\サンプル（見積書）.hpt"
        ' The whole file is built in memory and written once. wstr starts empty here because the
        ' block above clears it after writing. This sample numbers its boxes 1 to 40 without gaps,
        ' which SaveHPT2, MoveBox and DeleteBoxSection need because they stop at the first empty
        ' slot.
        If pFileCls.CheckFile(TempPath) = False Then
            '新規作成
            wstr = wstr & "[Device]" & vbCrLf
            ' Printer is an empty quoted string, so it reads back as an empty printer name.
            wstr = wstr & "Printer=""""" & vbCrLf
            wstr = wstr & "PaperSize=""A4""" & vbCrLf
            wstr = wstr & "PaperBin=""自動選択""" & vbCrLf
            wstr = wstr & "Orientation=""0""" & vbCrLf
            wstr = wstr & "PrintQuality=""200""" & vbCrLf
            ' The \n sequences in Comment become line breaks on load through ChangeCrLf, and the
            ' trailing \n leaves a final empty line.
            wstr = wstr & "Comment=""見積書のサンプルです。\n用紙サイズをＡ４にしてご使用ください。\nプリンターによっては余白情報が違いますのでご確認ください。\n""" & vbCrLf
            wstr = wstr & "[Body]" & vbCrLf
            wstr = wstr & "x=3" & vbCrLf
            wstr = wstr & "y=3" & vbCrLf
            wstr = wstr & "cx=200" & vbCrLf
            wstr = wstr & "cy=276" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=11.9" & vbCrLf
            wstr = wstr & "printstyle=0" & vbCrLf
            wstr = wstr & "printsymbol=0" & vbCrLf
            wstr = wstr & "printlineno=0" & vbCrLf
            wstr = wstr & "[Box1]" & vbCrLf
            wstr = wstr & "x=129" & vbCrLf
            wstr = wstr & "y=209" & vbCrLf
            wstr = wstr & "cx=49" & vbCrLf
            wstr = wstr & "cy=3" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""a""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=1" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box2]" & vbCrLf
            wstr = wstr & "x=23" & vbCrLf
            wstr = wstr & "y=189" & vbCrLf
            wstr = wstr & "cx=154" & vbCrLf
            wstr = wstr & "cy=3" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""a""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=1" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box3]" & vbCrLf
            wstr = wstr & "x=41" & vbCrLf
            wstr = wstr & "y=149" & vbCrLf
            wstr = wstr & "cx=78" & vbCrLf
            wstr = wstr & "cy=4" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""a""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=1" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box4]" & vbCrLf
            wstr = wstr & "x=13" & vbCrLf
            wstr = wstr & "y=64" & vbCrLf
            wstr = wstr & "cx=102" & vbCrLf
            wstr = wstr & "cy=14" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""a""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=9" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=1" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box5]" & vbCrLf
            wstr = wstr & "x=70" & vbCrLf
            wstr = wstr & "y=15" & vbCrLf
            wstr = wstr & "cx=60.8" & vbCrLf
            wstr = wstr & "cy=22.8" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""御見積書""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=24" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            ' frameline may be fractional; MakeVBox pads the selection frame by this value on each
            ' side of the box.
            wstr = wstr & "frameline=0.6" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box6]" & vbCrLf
            wstr = wstr & "x=181" & vbCrLf
            wstr = wstr & "y=3" & vbCrLf
            wstr = wstr & "cx=9" & vbCrLf
            wstr = wstr & "cy=5" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""WE-""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box7]" & vbCrLf
            wstr = wstr & "x=191" & vbCrLf
            wstr = wstr & "y=3" & vbCrLf
            wstr = wstr & "cx=12" & vbCrLf
            wstr = wstr & "cy=5" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""A0001""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box8]" & vbCrLf
            wstr = wstr & "x=168" & vbCrLf
            wstr = wstr & "y=41" & vbCrLf
            wstr = wstr & "cx=35" & vbCrLf
            wstr = wstr & "cy=5" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            ' text=date is written bare, as SaveHPT2 writes its keywords, with the layout given in
            ' format.
            wstr = wstr & "text=date" & vbCrLf
            wstr = wstr & "format=""YYYY年MM月DD日""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box9]" & vbCrLf
            wstr = wstr & "x=10" & vbCrLf
            wstr = wstr & "y=60" & vbCrLf
            wstr = wstr & "cx=90" & vbCrLf
            wstr = wstr & "cy=18" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=1" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            ' multiline=1 is set for boxes whose text holds \n sequences; after loading, box text
            ' keeps those two characters as they are, since ChangeCrLf is not applied to it.
            wstr = wstr & "text=""株式会社サンプル\n第一開発課""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=24" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box10]" & vbCrLf
            wstr = wstr & "x=99" & vbCrLf
            wstr = wstr & "y=61" & vbCrLf
            wstr = wstr & "cx=21" & vbCrLf
            wstr = wstr & "cy=17" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""御中""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=24" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box11]" & vbCrLf
            wstr = wstr & "x=138" & vbCrLf
            wstr = wstr & "y=90" & vbCrLf
            wstr = wstr & "cx=64" & vbCrLf
            wstr = wstr & "cy=23" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=1" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""〒012-3456\nほにゃらら県ほにゃらら市ほにゃら町\n株式会社サンプル\nTEL/FAX 0123-45-6789""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box12]" & vbCrLf
            wstr = wstr & "x=10" & vbCrLf
            wstr = wstr & "y=124" & vbCrLf
            wstr = wstr & "cx=178" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""ご注文の品納入の件につきまして、下記の通り御見積もりさせていただきます。""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box13]" & vbCrLf
            wstr = wstr & "x=39" & vbCrLf
            wstr = wstr & "y=145" & vbCrLf
            wstr = wstr & "cx=32" & vbCrLf
            wstr = wstr & "cy=8" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""合計金額""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=20" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box14]" & vbCrLf
            wstr = wstr & "x=70" & vbCrLf
            wstr = wstr & "y=145" & vbCrLf
            wstr = wstr & "cx=50" & vbCrLf
            wstr = wstr & "cy=8" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\6,300""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=20" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box15]" & vbCrLf
            wstr = wstr & "x=123" & vbCrLf
            wstr = wstr & "y=145" & vbCrLf
            wstr = wstr & "cx=32" & vbCrLf
            wstr = wstr & "cy=10" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""（ 税込金額 ）""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box16]" & vbCrLf
            wstr = wstr & "x=92" & vbCrLf
            wstr = wstr & "y=158" & vbCrLf
            wstr = wstr & "cx=87" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""有効期限は、発行日より一年とします。""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box17]" & vbCrLf
            wstr = wstr & "x=20" & vbCrLf
            wstr = wstr & "y=167" & vbCrLf
            wstr = wstr & "cx=160" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""内訳""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""bold""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""C0C0C0""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box18]" & vbCrLf
            wstr = wstr & "x=111" & vbCrLf
            wstr = wstr & "y=167" & vbCrLf
            wstr = wstr & "cx=9" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""数量""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""bold""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box19]" & vbCrLf
            wstr = wstr & "x=130" & vbCrLf
            wstr = wstr & "y=167" & vbCrLf
            wstr = wstr & "cx=10" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""単価""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""bold""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box20]" & vbCrLf
            wstr = wstr & "x=169" & vbCrLf
            wstr = wstr & "y=167" & vbCrLf
            wstr = wstr & "cx=9" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""金額""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""bold""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box21]" & vbCrLf
            wstr = wstr & "x=21" & vbCrLf
            wstr = wstr & "y=174" & vbCrLf
            wstr = wstr & "cx=88" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""サンプル商品１""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box22]" & vbCrLf
            wstr = wstr & "x=109" & vbCrLf
            wstr = wstr & "y=174" & vbCrLf
            wstr = wstr & "cx=10" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""1""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box23]" & vbCrLf
            wstr = wstr & "x=122" & vbCrLf
            wstr = wstr & "y=174" & vbCrLf
            wstr = wstr & "cx=17" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\1,000""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box24]" & vbCrLf
            wstr = wstr & "x=149" & vbCrLf
            wstr = wstr & "y=174" & vbCrLf
            wstr = wstr & "cx=30" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\1,000""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box25]" & vbCrLf
            wstr = wstr & "x=21" & vbCrLf
            wstr = wstr & "y=180" & vbCrLf
            wstr = wstr & "cx=88" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""サンプル商品２""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box26]" & vbCrLf
            wstr = wstr & "x=109" & vbCrLf
            wstr = wstr & "y=180" & vbCrLf
            wstr = wstr & "cx=10" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""1""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box27]" & vbCrLf
            wstr = wstr & "x=122" & vbCrLf
            wstr = wstr & "y=180" & vbCrLf
            wstr = wstr & "cx=17" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\2,000""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box28]" & vbCrLf
            wstr = wstr & "x=149" & vbCrLf
            wstr = wstr & "y=180" & vbCrLf
            wstr = wstr & "cx=30" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\2,000""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box29]" & vbCrLf
            wstr = wstr & "x=21" & vbCrLf
            wstr = wstr & "y=186" & vbCrLf
            wstr = wstr & "cx=88" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""サンプル商品３""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box30]" & vbCrLf
            wstr = wstr & "x=109" & vbCrLf
            wstr = wstr & "y=186" & vbCrLf
            wstr = wstr & "cx=10" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""1""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box31]" & vbCrLf
            wstr = wstr & "x=119" & vbCrLf
            wstr = wstr & "y=186" & vbCrLf
            wstr = wstr & "cx=20" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\3,000""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box32]" & vbCrLf
            wstr = wstr & "x=139" & vbCrLf
            wstr = wstr & "y=186" & vbCrLf
            wstr = wstr & "cx=40" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\3,000""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box33]" & vbCrLf
            wstr = wstr & "x=127" & vbCrLf
            wstr = wstr & "y=194" & vbCrLf
            wstr = wstr & "cx=10" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""小計""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box34]" & vbCrLf
            wstr = wstr & "x=139" & vbCrLf
            wstr = wstr & "y=194" & vbCrLf
            wstr = wstr & "cx=40" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\6,000""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box35]" & vbCrLf
            wstr = wstr & "x=127" & vbCrLf
            wstr = wstr & "y=200" & vbCrLf
            wstr = wstr & "cx=16" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""消費税""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box36]" & vbCrLf
            wstr = wstr & "x=139" & vbCrLf
            wstr = wstr & "y=200" & vbCrLf
            wstr = wstr & "cx=40" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\300""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box37]" & vbCrLf
            wstr = wstr & "x=127" & vbCrLf
            wstr = wstr & "y=206" & vbCrLf
            wstr = wstr & "cx=22" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""合計""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box38]" & vbCrLf
            wstr = wstr & "x=146" & vbCrLf
            wstr = wstr & "y=206" & vbCrLf
            wstr = wstr & "cx=33" & vbCrLf
            wstr = wstr & "cy=6" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\6,300""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""opaque""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box39]" & vbCrLf
            wstr = wstr & "x=14" & vbCrLf
            wstr = wstr & "y=228.5" & vbCrLf
            wstr = wstr & "cx=173" & vbCrLf
            wstr = wstr & "cy=30" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=1" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""\n　振り込み処理後は、下記の連絡フォームにて当社にお知らせください。\n\n　連絡フォームページ　：　http://www.sample.example/swreg/report.html\n　お問い合わせ先　　　：　info@sample.example\n""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0.5" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box40]" & vbCrLf
            wstr = wstr & "x=15" & vbCrLf
            wstr = wstr & "y=262" & vbCrLf
            wstr = wstr & "cx=172" & vbCrLf
            wstr = wstr & "cy=12" & vbCrLf
            wstr = wstr & "align=""right""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=1" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""取引銀行　○Ｘ銀行　◇△支店　普通　１２３４５６７　株式会社サンプル\n郵便振替　口座番号 12345-6-7890　加入者名 株式会社サンプル""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf

            pFileCls.TextWriteAll(TempPath, wstr, FSCls.FILEENCODETYPE.SHIFTJIS)
            wstr = ""
            TempPath = ""
        End If
        '---暑中お見舞い-----------------------
        TempPath = pstrTemplatePath & "\サンプル（暑中お見舞い）.hpt"
        ' Postcard sample. Quoted numbers such as PrintQuality are read through the INI API, which
        ' drops one pair of enclosing quotes before GetValue converts the text.
        If pFileCls.CheckFile(TempPath) = False Then
            '新規作成
            wstr = wstr & "[Device]" & vbCrLf
            wstr = wstr & "Printer=""""" & vbCrLf
            wstr = wstr & "PaperSize=""はがき""" & vbCrLf
            wstr = wstr & "PaperBin=""自動選択""" & vbCrLf
            wstr = wstr & "Orientation=""0""" & vbCrLf
            wstr = wstr & "PrintQuality=""720""" & vbCrLf
            wstr = wstr & "Comment=""暑中お見舞いのサンプルです\n用紙サイズを葉書に設定してご利用ください""" & vbCrLf
            wstr = wstr & "[Body]" & vbCrLf
            wstr = wstr & "x=3" & vbCrLf
            wstr = wstr & "y=3" & vbCrLf
            wstr = wstr & "cx=91" & vbCrLf
            wstr = wstr & "cy=127" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=11.8" & vbCrLf
            wstr = wstr & "printstyle=0" & vbCrLf
            wstr = wstr & "printsymbol=0" & vbCrLf
            wstr = wstr & "printlineno=0" & vbCrLf
            wstr = wstr & "[Box1]" & vbCrLf
            wstr = wstr & "x=3" & vbCrLf
            wstr = wstr & "y=8" & vbCrLf
            wstr = wstr & "cx=94" & vbCrLf
            wstr = wstr & "cy=65" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=1" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""暑中御見舞申上げます。\n漸くきびしい夏を迎えましたが、御一統\n様には殊のほかお元気にてお過しのこ\nとお喜び申上げます。まだまだ長い夏\nがつづきますので御健康に留意され、\nご自愛の程をお祈りいたします。\n\nなお、平素の御愛顧に深く感謝いたしま\nす。\nまずは暑中お伺いまで。\n""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ 明朝""" & vbCrLf
            wstr = wstr & "fontsize=14" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box2]" & vbCrLf
            wstr = wstr & "x=27" & vbCrLf
            wstr = wstr & "y=67" & vbCrLf
            wstr = wstr & "cx=21" & vbCrLf
            wstr = wstr & "cy=4" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""center""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=date" & vbCrLf
            wstr = wstr & "format=""YYYY年""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box3]" & vbCrLf
            wstr = wstr & "x=47" & vbCrLf
            wstr = wstr & "y=67" & vbCrLf
            wstr = wstr & "cx=11" & vbCrLf
            wstr = wstr & "cy=4" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""盛 夏""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            wstr = wstr & "[Box4]" & vbCrLf
            wstr = wstr & "x=3" & vbCrLf
            wstr = wstr & "y=111" & vbCrLf
            wstr = wstr & "cx=94" & vbCrLf
            wstr = wstr & "cy=19" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=1" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=""〒１２３－４５６７\nほにゃらら県ほにゃらら市ほにゃら町\nほにゃらら""" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=10" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=""transparent""" & vbCrLf
            wstr = wstr & "bgcolor=""FFFFFF""" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=""000000""" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf

            pFileCls.TextWriteAll(TempPath, wstr, FSCls.FILEENCODETYPE.SHIFTJIS)
            wstr = ""
            TempPath = ""
        End If
        '---通常　ーーーーーーーーー
        TempPath = pstrTemplatePath & "\サンプル（通常印刷）.hpt"
        ' The plain sample fills in the device keys, leaving Printer and PaperSize empty; an empty
        ' value reads back as GetValue's default, an empty string.
        If pFileCls.CheckFile(TempPath) = False Then
            '新規作成
            wstr = wstr & "[Device]" & vbCrLf
            wstr = wstr & "Printer=" & vbCrLf
            wstr = wstr & "PaperSize=" & vbCrLf
            wstr = wstr & "PaperBin=""プリンタの設定に従う""" & vbCrLf
            wstr = wstr & "Orientation=0" & vbCrLf
            wstr = wstr & "PrintQuality=200" & vbCrLf
            wstr = wstr & "PrintQualityY=200" & vbCrLf
            wstr = wstr & "ColorMode=0" & vbCrLf
            wstr = wstr & "PageOrder=0" & vbCrLf
            wstr = wstr & "ReversePageOrder=0" & vbCrLf
            wstr = wstr & "PageNoRelative=0" & vbCrLf
            wstr = wstr & "Comment=""通常印刷のサンプルです。\n用紙サイズをＡ４にしてご使用ください。\nプリンターによっては余白情報が違いますのでご確認ください。\n""" & vbCrLf
            wstr = wstr & "[Body]" & vbCrLf
            wstr = wstr & "x=10" & vbCrLf
            wstr = wstr & "y=20" & vbCrLf
            wstr = wstr & "cx=190" & vbCrLf
            wstr = wstr & "cy=257" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=10" & vbCrLf
            wstr = wstr & "printstyle=0" & vbCrLf
            wstr = wstr & "printsymbol=0" & vbCrLf
            wstr = wstr & "printlineno=0" & vbCrLf
            wstr = wstr & "printbackcolor=0" & vbCrLf
            wstr = wstr & "printfilename=0" & vbCrLf
            wstr = wstr & "printpageno=0" & vbCrLf
            wstr = wstr & "LineFeed=0" & vbCrLf
            wstr = wstr & "Column=1" & vbCrLf
            wstr = wstr & "ColumnInterval=10" & vbCrLf
            wstr = wstr & "[Box1]" & vbCrLf
            wstr = wstr & "x=5" & vbCrLf
            wstr = wstr & "y=5" & vbCrLf
            wstr = wstr & "cx=200" & vbCrLf
            wstr = wstr & "cy=5" & vbCrLf
            wstr = wstr & "align=""left""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=filename" & vbCrLf
            wstr = wstr & "format=""""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=transparent" & vbCrLf
            wstr = wstr & "bgcolor=FFFFFF" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf
            ' Box2 sits at y=287, below the body's lower edge at 20+257=277, so the page number
            ' prints under the text area; Box1 at y=5 holds the filename above it.
            wstr = wstr & "[Box2]" & vbCrLf
            wstr = wstr & "x=86" & vbCrLf
            wstr = wstr & "y=287" & vbCrLf
            wstr = wstr & "cx=29" & vbCrLf
            wstr = wstr & "cy=5" & vbCrLf
            wstr = wstr & "align=""center""" & vbCrLf
            wstr = wstr & "valign=""top""" & vbCrLf
            wstr = wstr & "multiline=0" & vbCrLf
            wstr = wstr & "wordbreak=0" & vbCrLf
            wstr = wstr & "text=pagenum" & vbCrLf
            wstr = wstr & "format=""- n/m -""" & vbCrLf
            wstr = wstr & "fontname=""ＭＳ ゴシック""" & vbCrLf
            wstr = wstr & "fontsize=12" & vbCrLf
            wstr = wstr & "fontcharset=128" & vbCrLf
            wstr = wstr & "fontstyle=""""" & vbCrLf
            wstr = wstr & "bgmode=transparent" & vbCrLf
            wstr = wstr & "bgcolor=FFFFFF" & vbCrLf
            wstr = wstr & "frameline=0" & vbCrLf
            wstr = wstr & "framecolor=" & vbCrLf
            wstr = wstr & "textcolor=000000" & vbCrLf

            ' Like the other samples, this one is written as Shift-JIS, the encoding LoadHPT
            ' assumes when it parses the box sections from the raw text.
            pFileCls.TextWriteAll(TempPath, wstr, FSCls.FILEENCODETYPE.SHIFTJIS)
            wstr = ""
            TempPath = ""
        End If
    End Sub
End Class
