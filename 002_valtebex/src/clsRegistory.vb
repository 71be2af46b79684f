''' <summary>
''' Wraps Windows registry access and INI-file access behind one object. The registry methods read
''' the hive from HKEY and the key path from SubKey, combining the two into a key path on each call,
''' so both should be set before those methods are used. The INI methods take the section, key and
''' file on every call and go through the kernel32 private-profile functions declared here.
''' SetINIValue can wrap values in double quotes with PlusWQ. GetINIValue strips quotes with
''' CutQuote and converts the text to the type already held by the caller's variable.
''' </summary>
Public Class clsRegistory


    ''' <summary>
    ''' The values are the predefined Win32 root-key handle constants. The registry methods compare
    ''' against them only to choose a .NET root or to build the textual hive prefix.
    ''' </summary>
    Enum REGTOPKEY
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
        HKEY_CURRENT_CONFIG = &H80000005
        HKEY_DYN_DATA = &H80000006
    End Enum

    '// API宣言供述
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpstring As String, ByVal lpFileName As String) As Integer
    Private Declare Unicode Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionW" (ByVal lpAppName As String, ByVal lpstring As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' The section is returned into a Char array as null-separated "key=value" entries. The
    ''' function's result is the number of characters copied.
    ''' </summary>
    Private Declare Unicode Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionW" (ByVal lpAppName As String, <Runtime.InteropServices.Out()> ByVal lpReturnedString() As Char, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    '// レジストリ内の使用するキーの「属性」。
    Private mhkHKey As REGTOPKEY = 0
    ''' <summary>
    ''' Holds the path below the hive with one leading and one trailing backslash removed by the
    ''' SubKey setter. SetValue, GetValue, DeleteKey and DeleteSubKey treat an empty value as "not
    ''' set" and return False.
    ''' </summary>
    Private mstrSubKey As String = ""

    '-- HKEY編集用プロパティ
    Public Property HKEY() As REGTOPKEY
        Get
            HKEY = mhkHKey
        End Get
        Set(ByVal Value As REGTOPKEY)
            mhkHKey = Value
        End Set
    End Property

    '-- SubKeyの値をセットする
    Public Property SubKey() As String
        Get
            SubKey = mstrSubKey
        End Get
        Set(ByVal Value As String)
            ' Assigning an empty string leaves the previous subkey unchanged. Only one backslash
            ' is stripped at each end, so "\Software\App\" becomes "Software\App", while "\\A"
            ' becomes "\A".
            Dim Work As String = String.Empty
            Work = Value
            If Work <> String.Empty Then
                If "\" = Microsoft.VisualBasic.Left(Work, 1) Then
                    Work = Microsoft.VisualBasic.Mid(Work, 2)
                End If

                If "\" = Microsoft.VisualBasic.Right(Work, 1) Then
                    Work = Microsoft.VisualBasic.Left(Work, Len(Work) - 1)
                End If
                mstrSubKey = Work
            End If
        End Set
    End Property

    '-- ２次キーの中にある信取得する
    Public Function GetSubkeys(ByRef SubKeys() As String) As Integer
        Dim mtmpcnt As Integer
        Dim HKeySet As Microsoft.Win32.RegistryKey = Nothing
        ' Only the current-user, local-machine and users hives are handled here. For any other
        ' hive, HKeySet stays Nothing and the method returns 0 without touching SubKeys.
        Select Case mhkHKey
            Case REGTOPKEY.HKEY_CURRENT_USER
                HKeySet = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(mstrSubKey, False)
            Case REGTOPKEY.HKEY_LOCAL_MACHINE   '/マシン依存
                HKeySet = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mstrSubKey, False)
            Case REGTOPKEY.HKEY_USERS
                HKeySet = Microsoft.Win32.Registry.Users.OpenSubKey(mstrSubKey, False)
        End Select
        If HKeySet Is Nothing Then Return 0

        ' The names array and the returned count come from the same open key. The key is closed
        ' only after both are read.
        SubKeys = HKeySet.GetSubKeyNames

        mtmpcnt = HKeySet.SubKeyCount
        HKeySet.Close()
        HKeySet = Nothing
        Return mtmpcnt
    End Function

    Public Function GetINIEnumSection(ByVal Section As String, ByRef Buffer As String, ByVal FileName As String) As Boolean
        Dim mtmpret As Integer = 0
        Dim mtmpbuf(1024 * 40 - 1) As Char
        Dim mtmpbuf2 As String
        ' The size limit passed is half the buffer length: 40960 / 2 = 20480 characters.
        mtmpret = GetPrivateProfileSection(Section, mtmpbuf, mtmpbuf.Length / 2, FileName)
        mtmpbuf2 = New String(mtmpbuf)
        mtmpbuf = Nothing
        If mtmpret = 0 Then Return False
        ' Only the copied characters are kept, so the returned text still contains the null
        ' characters that separate entries. For example, "a=1", null, "b=2" comes back as 7
        ' characters.
        mtmpbuf2 = Microsoft.VisualBasic.Left(mtmpbuf2, mtmpret)
        Buffer = mtmpbuf2
        Return True
    End Function


    '-- INIファイル内書き込み
    Public Function SetINIValue(ByVal Section As String, ByVal key As String, ByVal Value As Object, ByVal FileName As String, ByVal WQFlg As Boolean) As Boolean
        '記入内容はダブルクオートをつけること
        Dim mtmpret As Integer = 0
        ' With WQFlg set, "abc" is written as "abc" surrounded by double quotes. Value is
        ' converted to String first either way. A zero result from the API means the write failed,
        ' and False is returned.
        If WQFlg = True Then
            mtmpret = WritePrivateProfileString(Section, key, PlusWQ(CType(Value, String)), FileName)
        Else
            mtmpret = WritePrivateProfileString(Section, key, CType(Value, String), FileName)
        End If
        If 0 = mtmpret Then Return False
        Return True
    End Function

    '-- INIファイル内読み込み
    Public Function GetINIValue(ByVal Section As String, ByVal key As String, ByVal DefValue As Object, ByRef buffer As Object, ByVal FileName As String) As Boolean
        Dim mtmpbuf As String = ""
        Dim Work2 As String = ""
        Dim mtmpret As Integer = 0

        ' DefValue is passed to the API as the default. For a missing key, the API copies the
        ' default text and returns its length, so the method still returns True unless the default
        ' is empty.
        Work2 = CType(DefValue, String)
        Dim mtmpbuf2 As New System.Text.StringBuilder(1024 * 2)
        ' The StringBuilder is created with capacity 2048, and half of that, 1024, is given to the
        ' API as the size limit.
        mtmpret = GetPrivateProfileString(Section, key, Work2, mtmpbuf2, mtmpbuf2.Capacity / 2, FileName)
        mtmpbuf = mtmpbuf2.ToString
        mtmpbuf2 = Nothing
        ' A zero result means nothing was copied. The quote-stripped default is stored instead and
        ' False is returned.
        If 0 = mtmpret Then
            ' The output type follows the type of the value the caller put in buffer beforehand.
            ' For example, if buffer held 0 and the text is "12", buffer becomes the Integer 12.
            ' If it held False and the text is "True", it becomes True.
            Select Case VarType(buffer)
                Case VariantType.String
                    buffer = CutQuote(Work2)
                Case VariantType.Boolean
                    buffer = CType(CutQuote(Work2), Boolean)
                Case VariantType.Integer, VariantType.Short
                    buffer = CType(CutQuote(Work2), Integer)
                Case Else
                    buffer = CutQuote(Work2)
            End Select
            Return False
        End If
        mtmpbuf = Left(mtmpbuf, mtmpret)
        ' Anything from the first null character onward is dropped.
        mtmpret = InStr(mtmpbuf, Chr(&H0))
        If 0 <> mtmpret Then
            mtmpbuf = Left(mtmpbuf, mtmpret - 1)
        End If

        Select Case VarType(buffer)
            Case VariantType.String
                buffer = CutQuote(mtmpbuf)
            Case VariantType.Boolean
                buffer = CType(CutQuote(mtmpbuf), Boolean)
            Case VariantType.Integer, VariantType.Short
                buffer = CType(CutQuote(mtmpbuf), Integer)
            Case Else
                buffer = CutQuote(mtmpbuf)
        End Select
        Return True
    End Function

    '-- 文字列の間に入ってる ' と " を取る。
    Private Function CutQuote(ByVal BaseString As String) As String
        On Error Resume Next
        Dim Work As String = ""
        Dim mtmpi As Integer = 0

        Work = BaseString
        If Work = "" Then Return Work

        ' Every double quote is removed, not only those at the ends. The three branches all delete
        ' the single quote character found at position mtmpi. For example, "a""b" with quotes
        ' around it ends as ab.
        Do While True
            mtmpi = InStr(1, Work, Chr(34), vbTextCompare)
            If 0 = mtmpi Then
                Exit Do
            ElseIf 1 = mtmpi Then
                Work = Microsoft.VisualBasic.Mid(Work, 2)
            ElseIf mtmpi = Len(Work) Then
                Work = Microsoft.VisualBasic.Left(Work, Len(Work) - 1)
            Else
                Work = Microsoft.VisualBasic.Left(Work, mtmpi - 1) & Microsoft.VisualBasic.Mid(Work, mtmpi + 1)
            End If
        Loop

        ' The same removal is then applied to every single quote, so it's becomes its.
        Do While True
            mtmpi = InStr(1, Work, Chr(&H27), vbTextCompare)
            If 0 = mtmpi Then
                Exit Do
            ElseIf 1 = mtmpi Then
                Work = Microsoft.VisualBasic.Mid(Work, 2)
            ElseIf mtmpi = Len(Work) Then
                Work = Microsoft.VisualBasic.Left(Work, Len(Work) - 1)
            Else
                Work = Microsoft.VisualBasic.Left(Work, mtmpi - 1) & Microsoft.VisualBasic.Mid(Work, mtmpi + 1)
            End If
        Loop
        CutQuote = Work
    End Function

    '-- 文字列の両端に " を追加する。
    Private Function PlusWQ(ByVal BaseString As String) As String
        On Error Resume Next
        Dim Work As String = ""
        Work = BaseString
        ' An empty string becomes a pair of double quotes. Otherwise a quote is added only to an
        ' end that lacks one, so a string starting with a quote and ending in abc gets just a
        ' closing quote.
        If Len(Work) = 0 Then Return Chr(34) & Chr(34)
        If Chr(34) <> Microsoft.VisualBasic.Left(Work, 1) Then
            Work = Chr(34) & Work
        End If
        If Chr(34) <> Microsoft.VisualBasic.Right(Work, 1) Then
            Work = Work & Chr(34)
        End If
        Return Work
    End Function

    '-- キーを削除する
    '-- キーが無かったとしてもエラーにはせず成功を返す
    Public Function DeleteKey(ByVal KeyName As String) As Boolean
        ' Errors from opening or deleting are skipped by On Error Resume Next. Success is
        ' therefore decided by the GetValue check after the delete, not by the delete call itself.
        On Error Resume Next
        Dim mtmpstr As String = ""
        Dim mtmpentry As String = ""
        Dim mtmpvalue As Object = Nothing
        Dim hkeysub As Microsoft.Win32.RegistryKey
        If mstrSubKey = "" Then Return False

        mtmpentry = KeyName
        'Key, SubKey　は先の方で形式を成形しておくので　ここでは何もしなくてよい （と思う）

        '-- KeyNameの「\」を整形する
        If Chr(&H5C) = Microsoft.VisualBasic.Left(mtmpentry, 1) Then mtmpentry = Microsoft.VisualBasic.Mid(mtmpentry, 2)
        If Chr(&H5C) = Microsoft.VisualBasic.Right(mtmpentry, 1) Then mtmpentry = Microsoft.VisualBasic.Left(mtmpentry, Len(mtmpentry) - 1)

        'Key, SubKey,entryをまとめる
        mtmpstr = mtmpentry
        mtmpentry = ""

        ' This removes a named value, not a key, from the key at HKEY and SubKey. For hives other
        ' than current-user and local-machine, nothing is deleted and True is returned.
        Select Case mhkHKey
            Case REGTOPKEY.HKEY_CURRENT_USER
                hkeysub = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(mstrSubKey, True)
                If hkeysub Is Nothing Then Return False
                hkeysub.DeleteValue(mtmpstr)
                hkeysub.Close()
                hkeysub = Nothing

                'チェック
                If GetValue(mtmpstr, "", mtmpvalue) Then Return False
            Case REGTOPKEY.HKEY_LOCAL_MACHINE   '/マシン依存
                hkeysub = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mstrSubKey, True)
                If hkeysub Is Nothing Then Return False
                hkeysub.DeleteValue(mtmpstr)
                hkeysub.Close()
                hkeysub = Nothing

                'チェック
                If GetValue(mtmpstr, "", mtmpvalue) Then Return False
        End Select

        Return True
    End Function


    '-- 値をレジストリに書き込む
    '-- 書き込みには、先に使用するHKEY、SubKeyを設定しておく必要がある。
    '-- SubKeyが存在しない場合は作成する。
    '--
    '-- KeyやSubKeyにはデフォルト値の設定はできない
    Public Function SetValue(ByVal KeyName As String, ByVal NewValue As Object) As Boolean
        On Error GoTo L0
        Dim mtmpstr As String = ""

        ' An HKEY of 0 means no hive was ever chosen.
        If mhkHKey = 0 Then Return False
        If mstrSubKey = "" Then Return False

        'Key, SubKey　は先の方で形式を成形しておくので　ここでは何もしなくてよい （と思う）

        Select Case mhkHKey
            Case REGTOPKEY.HKEY_CURRENT_USER
                ' My.Computer.Registry.SetValue needs the full path including the hive name, and
                ' it creates the key if it does not exist.
                mtmpstr = "HKEY_CURRENT_USER" & Chr(&H5C) & mstrSubKey
            Case REGTOPKEY.HKEY_LOCAL_MACHINE   '/マシン依存
                mtmpstr = "HKEY_LOCAL_MACHINE" & Chr(&H5C) & mstrSubKey
        End Select

        '書き込み。キー、サブキーが存在していない場合は作成する。
        '　戻り値は特に設定されていないとみなして使用しない。（→不明な点)
        My.Computer.Registry.SetValue(mtmpstr, KeyName, NewValue)

        ' This return keeps the success path from running into the L0 failure branch.
        Return True
L0:
        Return False
    End Function

    '-- レジストリからデータを読み込む
    '-- 読み込みには、先に使用するHKEY、SubKeyを設定しておく必要がある。
    '-- 読み込みを失敗した場合は、既定値として入れておいた値を返す
    '--
    '-- [書式]
    '-- KeyName Key名
    '-- DefaultValue 返ってきた値が想定と異なる場合に使用する既定値
    '-- value[OUT] 読み込んだ値
    '--
    '-- [戻り値]
    '-- True:読み込み成功( or その必要無し ) False:読み込み失敗
    '--
    '-- [補足]
    '-- Keyが存在しない場合は、「False」を返す。
    Public Function GetValue(ByVal KeyName As String, ByVal DefValue As Object, ByRef Value As Object) As Boolean
        On Error Resume Next
        Dim mtmpstr As String = ""
        Dim mtmpretObj As Object
        ' Value is preset to DefValue, so on every False return the caller still receives the
        ' default.
        Value = DefValue

        If mhkHKey = 0 Then Return False
        If mstrSubKey = "" Then Return False

        'key, subkey　は先の方で形式を成形しておくので　ここでは何もしなくてよい （と思う）

        'Key, SubKey,entryをまとめる
        Select Case mhkHKey
            ' Unlike SetValue, reading also supports the classes-root hive.
            Case REGTOPKEY.HKEY_CLASSES_ROOT
                mtmpstr = "HKEY_CLASSES_ROOT" & Chr(&H5C) & mstrSubKey
            Case REGTOPKEY.HKEY_CURRENT_USER
                mtmpstr = "HKEY_CURRENT_USER" & Chr(&H5C) & mstrSubKey
            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                mtmpstr = "HKEY_LOCAL_MACHINE" & Chr(&H5C) & mstrSubKey
        End Select

        '読み込み
        mtmpretObj = My.Computer.Registry.GetValue(mtmpstr, KeyName, Nothing)
        If mtmpretObj Is Nothing Then
            '読み込み失敗
            GetValue = False
            Exit Function
        End If
        Value = mtmpretObj
        GetValue = True
    End Function

    '-- キーをまるごと削除する(サブキーおよびその下までもっていく)
    '-- [戻り値]
    '-- True : 削除に成功
    '-- False : 削除が出来なかった
    Public Function DeleteSubKey(ByVal KeyName As String) As Boolean
        Dim hkeysub As Microsoft.Win32.RegistryKey
        Dim mtmpstr As String = ""
        Dim mtmpentry As String = ""
        ' KeyName is a key below SubKey. After one leading and one trailing backslash are
        ' stripped, it is appended to form the key that is removed together with everything under
        ' it.
        If mstrSubKey = "" Then Return False

        '-- KeyNameの\を整形する
        mtmpentry = KeyName
        If "\" = Microsoft.VisualBasic.Left(mtmpentry, 1) Then
            mtmpentry = Microsoft.VisualBasic.Mid(mtmpentry, 2)
        End If
        If "\" = Microsoft.VisualBasic.Right(mtmpentry, 1) Then
            mtmpentry = Microsoft.VisualBasic.Left(mtmpentry, Len(mtmpentry) - 1)
        End If


        'Key, SubKey,entryをまとめる
        mtmpstr = mstrSubKey & "\" & mtmpentry

        Select Case mhkHKey
            Case REGTOPKEY.HKEY_CURRENT_USER
                ' The key is opened read-only first to confirm it exists, and that handle is
                ' closed before the tree is deleted. A missing key returns False.
                hkeysub = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(mtmpstr, False)
                If hkeysub Is Nothing Then Return False
                hkeysub.Close()
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(mtmpstr)
                hkeysub = Nothing
                ' The key is reopened after the delete. Finding it still present means the
                ' deletion failed. This method has no error handler, so errors from
                ' DeleteSubKeyTree propagate to the caller.
                hkeysub = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(mtmpstr, False)
                If hkeysub Is Nothing Then
                Else
                    hkeysub.Close()
                    Return False
                End If
            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                hkeysub = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mtmpstr, False)
                If hkeysub Is Nothing Then Return False
                hkeysub.Close()
                Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(mtmpstr)
                hkeysub = Nothing
                hkeysub = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mtmpstr, False)
                If hkeysub Is Nothing Then
                Else
                    hkeysub.Close()
                    Return False
                End If
        End Select
        ' Hives other than current-user and local-machine reach this line without any deletion and
        ' still return True.
        Return True
    End Function


End Class
