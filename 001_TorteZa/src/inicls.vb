''' <summary>
''' Reads setup INI files through the profile API, so the Windows rules apply: section and key
''' names match without case, quotes around a value are dropped, a missing key gives DefValue and
''' "Key=" gives "".
''' </summary>
Public Class inicls
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpApplicationName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpKeyName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpDefault As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpFileName As String) As Integer

    Public Function GetINI(ByVal Section As String, ByVal Key As String, ByVal DefValue As String, ByVal FileName As String) As String
        Dim Buffer As New System.Text.StringBuilder(32768)
        Dim Length As Integer = GetPrivateProfileString(Section, Key, DefValue, Buffer, Buffer.Capacity, FileName)
        Return Left(Buffer.ToString(), Length)
    End Function
End Class
