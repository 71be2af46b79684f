' Stands in for the Windows Script Host shell object, CreateObject("WScript.Shell"), with only the
' members the setup program calls: SpecialFolders.Item(name), CreateShortcut(path), and the shortcut's
' TargetPath, Arguments, WorkingDirectory, IconLocation, Description, WindowStyle and Save.
'
' SpecialFolders gives folders of this user under $HOME (the HOME of the process), made on first ask:
'   Desktop            $HOME/Desktop
'   StartMenu          $HOME/.local/share/StartMenu
'   Programs           $HOME/.local/share/StartMenu/Programs
'   Startup            $HOME/.local/share/StartMenu/Programs/Startup
'   AllUsersDesktop    $HOME/.local/share/AllUsers/Desktop
'   AllUsersStartMenu  $HOME/.local/share/AllUsers/StartMenu
'   AllUsersPrograms   $HOME/.local/share/AllUsers/StartMenu/Programs
'   AllUsersStartup    $HOME/.local/share/AllUsers/StartMenu/Programs/Startup
' Names are matched without regard to case; any other name gives "".
'
' A shortcut file here is UTF-8 text (no BOM), one "Key=Value" line per property, in this order:
'   TargetPath=...  Arguments=...  WorkingDirectory=...  IconLocation=...  Description=...  WindowStyle=n
' CreateShortcut on an existing file reads these lines back; Save writes them all (the folder must exist).
' Paths from callers may use "\" and a drive letter; they are taken as MONO_IOMAP=all takes them.

<ProgId("WScript.Shell")> _
Public Class WshShell
    Public ReadOnly Property SpecialFolders() As WshSpecialFolders
        Get
            Return New WshSpecialFolders
        End Get
    End Property

    Public Function CreateShortcut(ByVal PathLink As String) As WshShortcut
        Return New WshShortcut(PathLink)
    End Function

    Friend Shared Function UnixPath(ByVal PathName As String) As String
        If PathName Like "[A-Za-z]:*" Then PathName = Mid(PathName, 3)
        Return Replace(PathName, "\", "/")
    End Function
End Class

Public Class WshSpecialFolders
    Default Public ReadOnly Property Item(ByVal Name As String) As String
        Get
            Dim HomePath As String = Environment.GetEnvironmentVariable("HOME")
            If "" = HomePath Then HomePath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            Dim DataPath As String = HomePath & "/.local/share"
            Dim FolderPath As String

            Select Case LCase(Name)
                Case "desktop" : FolderPath = HomePath & "/Desktop"
                Case "startmenu" : FolderPath = DataPath & "/StartMenu"
                Case "programs" : FolderPath = DataPath & "/StartMenu/Programs"
                Case "startup" : FolderPath = DataPath & "/StartMenu/Programs/Startup"
                Case "allusersdesktop" : FolderPath = DataPath & "/AllUsers/Desktop"
                Case "allusersstartmenu" : FolderPath = DataPath & "/AllUsers/StartMenu"
                Case "allusersprograms" : FolderPath = DataPath & "/AllUsers/StartMenu/Programs"
                Case "allusersstartup" : FolderPath = DataPath & "/AllUsers/StartMenu/Programs/Startup"
                Case Else : Return ""
            End Select

            Directory.CreateDirectory(FolderPath)
            Return FolderPath
        End Get
    End Property
End Class

Public Class WshShortcut
    Public Property TargetPath As String = ""
    Public Property Arguments As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property IconLocation As String = ""
    Public Property Description As String = ""
    Public Property WindowStyle As Integer = 1

    Private FilePath As String

    Friend Sub New(ByVal PathLink As String)
        FilePath = WshShell.UnixPath(PathLink)
        If Not File.Exists(FilePath) Then Return

        For Each OneLine As String In File.ReadAllLines(FilePath, New Text.UTF8Encoding(False))
            Dim Pos As Integer = InStr(OneLine, "=")
            If 0 = Pos Then Continue For
            Dim Value As String = Mid(OneLine, Pos + 1)
            Select Case Left(OneLine, Pos - 1)
                Case "TargetPath" : TargetPath = Value
                Case "Arguments" : Arguments = Value
                Case "WorkingDirectory" : WorkingDirectory = Value
                Case "IconLocation" : IconLocation = Value
                Case "Description" : Description = Value
                Case "WindowStyle" : WindowStyle = CInt(Val(Value))
            End Select
        Next
    End Sub

    Public Sub Save()
        Dim LinkText As String = ""
        LinkText = LinkText & "TargetPath=" & TargetPath & vbLf
        LinkText = LinkText & "Arguments=" & Arguments & vbLf
        LinkText = LinkText & "WorkingDirectory=" & WorkingDirectory & vbLf
        LinkText = LinkText & "IconLocation=" & IconLocation & vbLf
        LinkText = LinkText & "Description=" & Description & vbLf
        LinkText = LinkText & "WindowStyle=" & WindowStyle & vbLf
        File.WriteAllText(FilePath, LinkText, New Text.UTF8Encoding(False))
    End Sub
End Class
