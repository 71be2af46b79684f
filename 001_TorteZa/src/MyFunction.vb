Imports System.IO
''' <summary>
''' General helpers shared by the setup program and the add-in: layout, registry (RegTopKey and
''' RegSection pick the key that RegistoryGet and RegistorySave use), files, units and colours.
''' </summary>
Public Class MyFunction
    Inherits FSCls

    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz1 As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
    Private Declare Unicode Function CreateDC Lib "GDI32" Alias "CreateDCW" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpszDriver As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpszDevice As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpszOutput As String, ByVal lpInitData As IntPtr) As Integer

    ''' <summary>
    ''' The values are the Windows HKEY handles; only the names are used to build key paths.
    ''' </summary>
    Public Enum REGHKEY
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
        HKEY_CURRENT_CONFIG = &H80000005
        HKEY_DYN_DATA = &H80000006
    End Enum

    Public Enum SFSSETTYPE
        AllSet
    End Enum

    Public RegTopKey As REGHKEY = REGHKEY.HKEY_CURRENT_USER
    Public RegSection As String = ""
    Public ErrorFileName As String = ""

    Private mobjToolTip As ToolTip

    Public Sub ControlMove(ByVal AControl As Object, ByVal X As Integer, ByVal Y As Integer, Optional ByVal Width As Integer = -1, Optional ByVal Height As Integer = -1)
        Call New clsControl().Move(AControl, X, Y, Width, Height)
    End Sub

    Public Function GetTitleHeight() As Integer
        Return GetFormTitleHeight()
    End Function

    Public Sub MoveDesktopCenter(ByVal AForm As Form)
        Dim Area As Rectangle = Screen.PrimaryScreen.WorkingArea
        AForm.Location = New Point(Area.Left + (Area.Width - AForm.Width) \ 2, Area.Top + (Area.Height - AForm.Height) \ 2)
    End Sub

    Public Sub ShowPopupHelp(ByVal AControl As Control, ByVal HelpText As String)
        If mobjToolTip Is Nothing Then mobjToolTip = New ToolTip
        mobjToolTip.Show(HelpText, AControl, 0, AControl.Height, 5000)
    End Sub

    ''' <summary>
    ''' Drops one double quote at each end: """a,b""" gives "a,b".
    ''' </summary>
    Public Function CutQuote(ByVal BaseString As String) As String
        If Left(BaseString, 1) = """" Then BaseString = Mid(BaseString, 2)
        If Right(BaseString, 1) = """" Then BaseString = Left(BaseString, Len(BaseString) - 1)
        Return BaseString
    End Function

    ''' <summary>
    ''' Appends a dated line to ErrorFileName; does nothing while it is "".
    ''' </summary>
    Public Sub InfoErrorLog(ByVal LogText As String)
        If ErrorFileName = "" Then Exit Sub
        Try
            TextFileWrite(ErrorFileName, Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & LogText & vbCrLf, True, FILEENCODETYPE.SHIFTJIS)
        Catch ex As Exception
        End Try
    End Sub

    Private Function RegKeyPath() As String
        Return [Enum].GetName(GetType(REGHKEY), RegTopKey) & "\" & RegSection
    End Function

    Public Function RegistoryGet(ByVal KeyName As String, ByVal DefValue As Object) As Object
        Try
            Dim Value As Object = My.Computer.Registry.GetValue(RegKeyPath(), KeyName, DefValue)
            If Value Is Nothing Then Return DefValue
            Return Value
        Catch ex As Exception
            Return DefValue
        End Try
    End Function

    Public Function RegistorySave(ByVal KeyName As String, ByVal Value As Object) As Boolean
        Try
            My.Computer.Registry.SetValue(RegKeyPath(), KeyName, Value)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the folder exists; FreeSpace gets the free MB of its drive.
    ''' </summary>
    Public Function FolderCheck(ByVal FolderPath As String, ByRef FreeSpace As Double) As Boolean
        If Not CheckFolder(FolderPath) Then Return False
        FreeSpace = GetDriveFreeSpace(FolderPath)
        Return True
    End Function

    Public Function FolderCreate(ByVal FolderPath As String) As Boolean
        Return CreateFolder(FolderPath)
    End Function

    Public Function FolderDelete(ByVal FolderPath As String) As Boolean
        Return DeleteFolder(FolderPath)
    End Function

    Public Function FileCopy(ByVal FileName As String, ByVal SourceFolder As String, ByVal DestFolder As String, ByVal OverWrite As Boolean) As Boolean
        Return CopyFile(FileName, SourceFolder, DestFolder, OverWrite)
    End Function

    Public Function FileDelete(ByVal FilePath As String, ByVal Mode As FILEDELETEMODE) As Boolean
        Return DeleteFile(FilePath, Mode)
    End Function

    ''' <summary>
    ''' True when the file exists; FileSize gets its length in bytes.
    ''' </summary>
    Public Function FileCheck(ByVal FilePath As String, ByRef FileSize As Object) As Boolean
        If Not CheckFile(FilePath) Then Return False
        FileSize = GetFileInfo(FilePath, GFIII.Length)
        Return True
    End Function

    Public Function FileReadAll(ByVal FilePath As String, ByVal EncodeType As FILEENCODETYPE) As String
        Return TextFileReadAll(FilePath, EncodeType)
    End Function

    Public Sub FileWriteAll(ByVal FilePath As String, ByVal Text As String, ByVal EncodeType As FILEENCODETYPE)
        TextFileWrite(FilePath, Text, False, EncodeType)
    End Sub

    ''' <summary>
    ''' Pixels at Dpi dots per inch to millimetres, and back.
    ''' </summary>
    Public Function PixelToMill(ByVal Pixel As Single, ByVal Dpi As Single) As Single
        Return Pixel * 25.4F / Dpi
    End Function

    Public Function MillToPixel(ByVal Mill As Single, ByVal Dpi As Single) As Single
        Return Mill * Dpi / 25.4F
    End Function

    Public Function GetScreenSize() As Size
        Return Screen.PrimaryScreen.Bounds.Size
    End Function

    Public Function GetDPI() As Integer
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Return CInt(g.DpiX)
        End Using
    End Function

    Public Function GetOSMajorVersion() As Integer
        Return Environment.OSVersion.Version.Major
    End Function

    ''' <summary>
    ''' Restores the form's bounds saved by SaveFormStyle under HKEY_CURRENT_USER\KeyPath, else
    ''' uses DefPoint and DefSize.
    ''' </summary>
    Public Sub SetFormStyle(ByVal AForm As Form, ByVal KeyPath As String, ByVal SetType As SFSSETTYPE, ByVal DefPoint As Point, ByVal DefSize As Size)
        RegTopKey = REGHKEY.HKEY_CURRENT_USER
        RegSection = KeyPath
        AForm.Location = New Point(RegistoryGet(AForm.Name & "Left", DefPoint.X), RegistoryGet(AForm.Name & "Top", DefPoint.Y))
        AForm.Size = New Size(RegistoryGet(AForm.Name & "Width", DefSize.Width), RegistoryGet(AForm.Name & "Height", DefSize.Height))
    End Sub

    Public Sub SaveFormStyle(ByVal AForm As Form, ByVal KeyPath As String)
        Dim Bounds As Rectangle = AForm.Bounds
        If AForm.WindowState <> FormWindowState.Normal Then Bounds = AForm.RestoreBounds
        RegTopKey = REGHKEY.HKEY_CURRENT_USER
        RegSection = KeyPath
        RegistorySave(AForm.Name & "Left", Bounds.Left)
        RegistorySave(AForm.Name & "Top", Bounds.Top)
        RegistorySave(AForm.Name & "Width", Bounds.Width)
        RegistorySave(AForm.Name & "Height", Bounds.Height)
    End Sub

    ''' <summary>
    ''' The child window of ParentHwnd whose caption is Caption; 0 when there is none.
    ''' </summary>
    Public Function GetWindowHwnd(ByVal ParentHwnd As Integer, ByVal Caption As String) As Integer
        Return FindWindowEx(ParentHwnd, 0, vbNullString, Caption)
    End Function

    ''' <summary>
    ''' A device context for the named printer ("" = the default printer).
    ''' </summary>
    Public Function GetPrinterHDC(ByVal PrinterName As String) As Integer
        If PrinterName = "" Then PrinterName = New System.Drawing.Printing.PrinterSettings().PrinterName
        Return CreateDC("WINSPOOL", PrinterName, vbNullString, IntPtr.Zero)
    End Function

    ''' <summary>
    ''' Colours are stored as "RRGGBB" without "#". HTMLColorToInt32 gives a Windows COLORREF
    ''' (&amp;H00BBGGRR), the form ColorDialog.CustomColors takes.
    ''' </summary>
    Public Function HTMLColorToColorObject(ByVal HTMLColor As String) As Color
        Dim Value As Integer = Convert.ToInt32(HTMLColor, 16)
        Return Color.FromArgb((Value >> 16) And &HFF, (Value >> 8) And &HFF, Value And &HFF)
    End Function

    Public Function HTMLColorToInt32(ByVal HTMLColor As String) As Integer
        Return ColorTranslator.ToWin32(HTMLColorToColorObject(HTMLColor))
    End Function

    Public Function ColorObjectToHTMLColor(ByVal AColor As Color) As String
        Return AColor.R.ToString("X2") & AColor.G.ToString("X2") & AColor.B.ToString("X2")
    End Function

    ''' <summary>
    ''' Shortcut text such as "Ctrl+P" for a key code and a mask (Shift 1, Ctrl 2, Alt 4), as
    ''' MainCode.MakeKeyChr shows it; -1 (unassigned) gives "".
    ''' </summary>
    Public Function ConvKeyCodeToText(ByVal KeyCode As Integer, ByVal Mask As Integer) As String
        Dim MaskNames() As String = {"", "Shift+", "Ctrl+", "Ctrl+Shift+", "Alt+", "Ctrl+Alt+", "Alt+Shift+", "Ctrl+Alt+Shift+"}
        Dim OemNames() As String = {":", ";", ",", "-", ".", "/", "@"}
        Dim KeyText As String
        If KeyCode < 0 Then Return ""
        Select Case KeyCode
            Case Keys.NumPad0 To Keys.NumPad9
                KeyText = "num" & (KeyCode - Keys.NumPad0)
            Case Keys.Multiply, Keys.Add, Keys.Subtract, Keys.Decimal, Keys.Divide
                KeyText = "num" & Mid("*+ -./", KeyCode - Keys.Multiply + 1, 1)
            Case Keys.F1 To Keys.F12
                KeyText = "F" & (KeyCode - Keys.F1 + 1)
            Case 186 To 192
                KeyText = OemNames(KeyCode - 186)
            Case 219 To 222
                KeyText = Mid("[\]^", KeyCode - 218, 1)
            Case Else
                KeyText = UCase(Chr(KeyCode))
        End Select
        If Mask < 0 OrElse Mask > 7 Then Mask = 0
        Return MaskNames(Mask) & KeyText
    End Function
End Class
