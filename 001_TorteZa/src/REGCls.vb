''' <summary>
''' REGCls reads and writes the Windows registry under one root hive and one subkey path, which
''' callers set through the HKEY and SubKey properties before calling any other method. SetValue and
''' GetValue join both into a full path string for My.Computer.Registry. GetSubkeys, DeleteKey and
''' DeleteSubKey open the subkey through Microsoft.Win32.Registry instead. Only the current user,
''' local machine and users hives are acted on. Methods report results as a Boolean or a count, and
''' DeleteKey calls GetValue to check that its deletion took effect.
''' </summary>
Public Class REGCls
    Public Enum REGTOPKEY
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
        HKEY_CURRENT_CONFIG = &H80000005
        HKEY_DYN_DATA = &H80000006
    End Enum
    ''' <summary>
    ''' Starts at 0, which matches no enum member, so SetValue and GetValue return False until HKEY
    ''' is assigned.
    ''' </summary>
    Private mhkHKey As REGTOPKEY = 0
    ''' <summary>
    ''' Held without a leading or trailing backslash, because the SubKey setter strips them; an
    ''' empty string means no subkey has been chosen.
    ''' </summary>
    Private mstrSubKey As String = ""

    Public Function SetValue(ByVal KeyName As String, ByVal NewValue As Object) As Boolean
        On Error GoTo ErrFailed
        Dim strRegPath As String = ""

        If HKEY = 0 Then Return False
        If mstrSubKey = "" Then Return False

        ' Any hive other than these three leaves strRegPath empty.
        Select Case HKEY
            Case Is = REGTOPKEY.HKEY_CURRENT_USER
                strRegPath = "HKEY_CURRENT_USER\" & mstrSubKey
            Case Is = REGTOPKEY.HKEY_LOCAL_MACHINE
                strRegPath = "HKEY_LOCAL_MACHINE\" & mstrSubKey
            Case Is = REGTOPKEY.HKEY_USERS
                strRegPath = "HKEY_USERS\" & mstrSubKey
        End Select

        ' The library creates the subkey if it is missing; any error jumps to ErrFailed and the
        ' method returns False.
        My.Computer.Registry.SetValue(strRegPath, KeyName, NewValue)
        Return True
ErrFailed:
        Return False
    End Function
    ''' <summary>
    ''' Replaces SubKeys with the child key names and returns their count; when the hive is
    ''' unhandled or the subkey cannot be opened, it returns 0 and leaves SubKeys unchanged.
    ''' </summary>
    Public Function GetSubkeys(ByRef SubKeys() As String) As Integer
        Dim oCurrentKey As Microsoft.Win32.RegistryKey = Nothing
        Dim lngCount As Integer = 0

        Select Case mhkHKey
            Case Is = REGTOPKEY.HKEY_CURRENT_USER
                oCurrentKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(mstrSubKey, False)
            Case Is = REGTOPKEY.HKEY_LOCAL_MACHINE
                oCurrentKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mstrSubKey, False)
            Case Is = REGTOPKEY.HKEY_USERS
                oCurrentKey = Microsoft.Win32.Registry.Users.OpenSubKey(mstrSubKey, False)
            Case Else
        End Select

        If oCurrentKey Is Nothing Then Return 0

        SubKeys = oCurrentKey.GetSubKeyNames()
        lngCount = oCurrentKey.SubKeyCount
        oCurrentKey.Close()
        oCurrentKey = Nothing
        Return lngCount
    End Function
    ''' <summary>
    ''' Deletes a value named KeyName, not a key, from the current subkey. Because of Resume Next, a
    ''' failing DeleteValue does not stop the method; success is judged afterwards by whether
    ''' GetValue can still read the value.
    ''' </summary>
    Public Function DeleteKey(ByVal KeyName As String) As Boolean
        On Error Resume Next

        Dim strValue As String = ""
        Dim strName As String = ""
        Dim oKey As Microsoft.Win32.RegistryKey
        Dim vNew As Object = Nothing


        If mstrSubKey = "" Then Return False

        strName = KeyName
        ' Strips one backslash from each end, so "\Color\" becomes "Color".
        If "\" = Left(strName, 1) Then strName = Mid(strName, 2)
        If "\" = Right(strName, 1) Then strName = Left(strName, Len(strName) - 1)

        strValue = strName
        strName = ""

        Select Case mhkHKey
            Case Is = REGTOPKEY.HKEY_CURRENT_USER
                ' Opened writable, because DeleteValue needs write access.
                oKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(mstrSubKey, True)
                If oKey Is Nothing Then Return False
                oKey.DeleteValue(strValue)
                oKey.Close()
                oKey = Nothing
                ' If the value can still be read after the delete, the method reports failure.
                If GetValue(strValue, "", vNew) Then Return False

            Case Is = REGTOPKEY.HKEY_LOCAL_MACHINE
                oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(mstrSubKey, True)
                If oKey Is Nothing Then Return False
                oKey.DeleteValue(strValue)
                oKey.Close()
                oKey = Nothing
                If GetValue(strValue, "", vNew) Then Return False

            Case Is = REGTOPKEY.HKEY_USERS
                oKey = Microsoft.Win32.Registry.Users.OpenSubKey(mstrSubKey, True)
                If oKey Is Nothing Then Return False
                oKey.DeleteValue(strValue)
                oKey.Close()
                oKey = Nothing
                If GetValue(strValue, "", vNew) Then Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Value is set to DefValue first, so every False return leaves the caller with the default.
    ''' True means the value exists and Value holds it.
    ''' </summary>
    Public Function GetValue(ByVal KeyName As String, ByVal DefValue As Object, ByRef Value As Object) As Boolean
        On Error Resume Next
        Dim strRegPath As String = ""
        Dim vGotValue As Object

        Value = DefValue
        If HKEY = 0 Then Return False
        If mstrSubKey = "" Then Return False

        Select Case HKEY
            Case Is = REGTOPKEY.HKEY_CURRENT_USER
                strRegPath = "HKEY_CURRENT_USER\" & mstrSubKey
            Case Is = REGTOPKEY.HKEY_LOCAL_MACHINE
                strRegPath = "HKEY_LOCAL_MACHINE\" & mstrSubKey
            Case Is = REGTOPKEY.HKEY_USERS
                strRegPath = "HKEY_USERS\" & mstrSubKey
        End Select

        ' Returns Nothing when the key or the value is missing. Under Resume Next, an error here
        ' also leaves vGotValue as Nothing, so the method returns False.
        vGotValue = My.Computer.Registry.GetValue(strRegPath, KeyName, Nothing)
        If vGotValue Is Nothing Then Return False
        Value = vGotValue
        Return True
    End Function
    ''' <summary>
    ''' Removes the child key KeyName and all of its descendants below the current subkey. Returns
    ''' False if the child does not exist beforehand or can still be opened afterwards. This method
    ''' has no error handler, so errors raised by DeleteSubKeyTree reach the caller.
    ''' </summary>
    Public Function DeleteSubKey(ByVal KeyName As String) As Boolean
        Dim oKey As Microsoft.Win32.RegistryKey
        Dim strTmp As String = ""
        Dim strSubKey As String = ""

        If mstrSubKey = "" Then Return False

        strSubKey = KeyName
        If "\" = Left(strSubKey, 1) Then strSubKey = Mid(strSubKey, 2)
        If "\" = Right(strSubKey, 1) Then strSubKey = Left(strSubKey, Len(strSubKey) - 1)
        ' For example, SubKey "Software\App" and KeyName "\Cache\" give "Software\App\Cache".
        strTmp = mstrSubKey & "\" & strSubKey

        Select Case mhkHKey
            Case Is = REGTOPKEY.HKEY_CURRENT_USER
                ' Opened read-only only to test that the key exists, then closed before the tree
                ' is deleted.
                oKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(strTmp, False)
                If oKey Is Nothing Then Return False
                oKey.Close()
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(strTmp)
                oKey = Nothing
                ' Reopening after the delete confirms the key is gone.
                oKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(strTmp, False)
                If Not oKey Is Nothing Then
                    oKey.Close()
                    Return False
                End If

            Case Is = REGTOPKEY.HKEY_LOCAL_MACHINE
                oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strTmp, False)
                If oKey Is Nothing Then Return False
                oKey.Close()
                Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(strTmp)
                oKey = Nothing
                oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strTmp, False)
                If Not oKey Is Nothing Then
                    oKey.Close()
                    Return False
                End If

            Case Is = REGTOPKEY.HKEY_USERS
                oKey = Microsoft.Win32.Registry.Users.OpenSubKey(strTmp, False)
                If oKey Is Nothing Then Return False
                oKey.Close()
                Microsoft.Win32.Registry.Users.DeleteSubKeyTree(strTmp)
                oKey = Nothing
                oKey = Microsoft.Win32.Registry.Users.OpenSubKey(strTmp, False)
                If Not oKey Is Nothing Then
                    oKey.Close()
                    Return False
                End If
        End Select
        Return True
    End Function
    ''' <summary>
    ''' No check is made here; 0 or any enum value is stored as given.
    ''' </summary>
    Public Property HKEY() As REGTOPKEY
        Get
            Return mhkHKey
        End Get
        Set(ByVal value As REGTOPKEY)
            mhkHKey = value
        End Set
    End Property
    ''' <summary>
    ''' The setter trims one backslash from each end so that paths joined with "\" get no doubled
    ''' separator. For example, "\\" becomes "\" and then "", which the methods treat as no subkey.
    ''' </summary>
    Public Property SubKey() As String
        Get
            Return mstrSubKey
        End Get
        Set(ByVal value As String)
            Dim strTmp As String = ""

            strTmp = value
            If "" = strTmp Then
                mstrSubKey = strTmp
            Else
                If "\" = Left(strTmp, 1) Then strTmp = Mid(strTmp, 2)
                If "\" = Right(strTmp, 1) Then strTmp = Left(strTmp, Len(strTmp) - 1)
                mstrSubKey = strTmp
            End If
        End Set
    End Property
End Class
