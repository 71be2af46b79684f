Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.Cryptography
Imports System.Web.HttpUtility
Imports System.IO
Partial Module MainCode

    'ウィンドウのタイトルを返す
    Public Function GetWindowTitle(ByVal WindowHandle As Integer) As String
        Dim sWindowText As String = ""
        Dim lRetVal As Integer = 0

        ' Pre-filled with Chr(0), so the first Chr(0) left after the call marks where the window
        ' text ends. The size passed is the full buffer, 256.
        sWindowText = New String(Chr(0), 256)
        lRetVal = GetWindowText(WindowHandle, sWindowText, Len(sWindowText))
        ' InStr gives 0 when no Chr(0) is found. With Option Strict Off, any nonzero position
        ' counts as True. For example, text "Setup" puts Chr(0) at 6, and Left keeps 5 characters.
        lRetVal = InStr(1, sWindowText, Chr(0))
        If lRetVal Then
            GetWindowTitle = Left(sWindowText, lRetVal - 1)
        Else
            GetWindowTitle = ""
        End If
    End Function

    Public Structure FileInfo
        Public Filename As String
        Public InstallPath As String
        Public RegFlg As Integer
        Public CopyFlg As Integer
    End Structure

    Public Structure MenuItemInfo
        Public Title As String
        Public AppPath As String
        Public CLine As String
        Public IconInfo As String
        Public EnabledFlg As Boolean
    End Structure

    Public Structure RegInfo
        Public RegTitle As String
        Public RegHKey As String
        Public RegSection As String
        Public RegKey As String
        Public RegValue As String
        Public RegType As String
    End Structure

    Public Structure RemoveRegInfo
        Public RegHKey As String
        Public RegSection As String
        Public RegKey As String
    End Structure

    Public Structure SetupIni
        Public Version As Integer
        Public AppTitle As String
        Public AppKey As String
        Public DefaultPath As String
        Public InstallPath As String
        Public SetupFilename As String
        Public AddinFlg As Boolean
        Public StartupInfo As String
        Public PublisherName As String
        Public ShortcutInfo As String
        Public MenuOpt As Integer
        Public StartupOpt As Integer
        Public ShortcutIconOpt As Integer
        ''' <summary>
        ''' Array fields stay Nothing until they are assigned.
        ''' </summary>
        Public Files() As MainCode.FileInfo
        Public Regs() As MainCode.RegInfo
        Public RemoveRegs() As MainCode.RemoveRegInfo
        Public MenuPath As String
        Public MenuItem() As MainCode.MenuItemInfo
        Public VB6InstallFlg As Boolean
        Public VB6InstallPath As String
        Public VB6UninstallCmd As String
        Public VB6UninstallKey As String
        Public Msg As String
    End Structure

End Module
