''' <summary>
''' Registers or unregisters a COM server DLL in-process. It loads the DLL with LoadLibrary, looks
''' up the exported DllRegisterServer or DllUnregisterServer entry with GetProcAddress, binds that
''' address to a matching parameterless delegate through Marshal.GetDelegateForFunctionPointer, and
''' calls it. Both public methods follow the same order: confirm the file exists with CheckFile,
''' then load, resolve, invoke, and call FreeLibrary before reporting. The module handle and the
''' bound delegates are instance fields that every call overwrites, so one instance must not run two
''' registrations at once. A call counts as a success only when the entry point returns 0, the
''' HRESULT S_OK.
''' </summary>
Public Class COMCls
    Private hModule As IntPtr

    Private Delegate Function DllRegisterServer() As Int32
    Private Delegate Function DllUnRegisterServer() As Int32

    Private RegisterServer As DllRegisterServer
    Private UnRegisterServer As DllUnRegisterServer

    <Runtime.InteropServices.DllImport("Kernel32.dll", _
        EntryPoint:="LoadLibrary", CharSet:=Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function LoadLibrary(ByVal lpDllName As String) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("Kernel32.dll", _
    EntryPoint:="FreeLibrary", CharSet:=Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function FreeLibrary(ByVal hModule As IntPtr) As Int32
    End Function

    <Runtime.InteropServices.DllImport("Kernel32.dll", _
        EntryPoint:="GetProcAddress", CharSet:=Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function GetProcAddress(ByVal hModule As IntPtr, _
    ByVal lpProcName As String) As IntPtr
    End Function

    'Call Lib RegisterCOM ver2.0.0
    '指定されたDllをCOM登録する
    '
    '   @param[in]         DllFilename      登録したいDLLの名前
    '   @return            成功ならTrue、失敗ならFalse

    Public Function RegisterCOM(ByVal DllFilename As String) As Boolean
        On Error Resume Next
        ' Stays a failure code unless the entry point runs and gives its own result.
        Dim ret As Int32 = -1
        If Me.CheckFile(DllFilename) = False Then Return False

        hModule = LoadLibrary(DllFilename)
        ' LoadLibrary gives a zero handle when the DLL or one of its dependencies cannot be
        ' loaded, including a DLL built for a different bitness than the running process.
        If hModule = System.IntPtr.Zero Then Return False

        Dim ptr As IntPtr = GetProcAddress(hModule, "DllRegisterServer")
        If ptr <> System.IntPtr.Zero Then
            RegisterServer = CType(Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer( _
                ptr, GetType(DllRegisterServer)), DllRegisterServer)
        Else
            ' The module is released before failing, so a DLL without the export stays loaded no
            ' longer than this call.
            FreeLibrary(hModule)
            Return False
        End If

        ret = RegisterServer.Invoke()

        ' The handle is freed only after Invoke returns, because the delegate points into the
        ' loaded module and cannot be used once the module is unloaded.
        FreeLibrary(hModule)
        If ret = 0 Then
            Return True
        Else
            Return False
        End If


    End Function

    'Call Lib UnregisterCOM ver2.0.0
    '指定されたDLLのCOMを解除する
    '
    '   @param[in]         DllFilename      COMを解除するDLLの名前
    '   @return            成功ならTrue、失敗ならFalse

    Public Function UnRegisterCOM(ByVal DllFilename As String) As Boolean
        On Error Resume Next
        ' Stays a failure code unless the entry point runs and gives its own result.
        Dim ret As Int32 = -1
        If Me.CheckFile(DllFilename) = False Then Return False

        hModule = LoadLibrary(DllFilename)
        If hModule = System.IntPtr.Zero Then Return False

        ' GetProcAddress matches export names case-sensitively, so this string decides which entry
        ' is found, not the spelling of the delegate type.
        Dim ptr As IntPtr = GetProcAddress(hModule, "DllUnregisterServer")
        If ptr <> System.IntPtr.Zero Then
            UnRegisterServer = CType(Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer( _
                ptr, GetType(DllUnRegisterServer)), DllUnRegisterServer)
        Else
            FreeLibrary(hModule)
            Return False
        End If

        ret = UnRegisterServer.Invoke()


        FreeLibrary(hModule)

        If ret = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    'CheckFile
    'ファイルが存在するかをチェックする
    '
    '   @param[in]             Filename           ファイルのパス
    '   @return                                   あればTrue　なければFalse
    Private Function CheckFile(ByVal Filename As String) As Boolean
        On Error Resume Next
        If My.Computer.FileSystem.FileExists(Filename) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
