Imports System.IO
''' <summary>
''' File and folder helpers shared by the setup program and the add-in. Callers build paths with
''' "\"; a path handed back (GFIII.FolderName) keeps that form.
''' </summary>
Public Class FSCls
    Inherits clsSystem

    Public Enum FILEDELETEMODE
        NoMessage
        DeletePermanently
    End Enum

    Public Enum GFIII
        LastWriteTime
        Length
        Name
        FolderName
    End Enum

    ''' <summary>
    ''' Where MakeShortCutMenu puts its shortcut: the user's Startup folder, the all-users
    ''' program menu or the all-users desktop.
    ''' </summary>
    Public Enum MSCMMM
        CURRENTUSERS_STARTUP
        ALLUSERS_PROGRAMS
        ALLUSERS_DESKTOP
    End Enum

    Public Enum GFCM
        All
    End Enum

    Public Function CheckFile(ByVal FilePath As String) As Boolean
        Return File.Exists(FilePath)
    End Function

    Public Function CheckFolder(ByVal FolderPath As String) As Boolean
        Return Directory.Exists(FolderPath)
    End Function

    Public Function CreateFolder(ByVal FolderPath As String) As Boolean
        Try
            Directory.CreateDirectory(FolderPath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the folder only when it is empty. False when it is missing or still holds entries.
    ''' </summary>
    Public Function DeleteFolder(ByVal FolderPath As String) As Boolean
        Try
            Directory.Delete(FolderPath, False)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows no message in either mode (there is no recycle bin to send to). "" gives False; a
    ''' file that is already gone gives True.
    ''' </summary>
    Public Function DeleteFile(ByVal FilePath As String, ByVal Mode As FILEDELETEMODE) As Boolean
        If FilePath = "" Then Return False
        Try
            If File.Exists(FilePath) Then File.Delete(FilePath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The file is deleted now: an open or running file can be unlinked here, so nothing has to
    ''' wait for a restart.
    ''' </summary>
    Public Function DeleteFileForReboot(ByVal FilePath As String) As Boolean
        Return DeleteFile(FilePath, FILEDELETEMODE.NoMessage)
    End Function

    Public Function CopyFile(ByVal FileName As String, ByVal SourceFolder As String, ByVal DestFolder As String, ByVal OverWrite As Boolean) As Boolean
        Try
            File.Copy(SourceFolder & "\" & FileName, DestFolder & "\" & FileName, OverWrite)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Renames within the file's folder. When FilePath is gone and NewName exists, the backup is
    ''' renamed back to FilePath: install backs up with Rename(file, "file.org") and the rollback
    ''' restores it with the same call after deleting the copied file.
    ''' </summary>
    Public Function Rename(ByVal FilePath As String, ByVal NewName As String) As Boolean
        Dim NewPath As String = GetFileInfo(FilePath, GFIII.FolderName) & "\" & NewName
        Try
            If File.Exists(FilePath) Then
                File.Move(FilePath, NewPath)
            Else
                File.Move(NewPath, FilePath)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function GetFileInfo(ByVal FilePath As String, ByVal Info As GFIII) As Object
        Dim Pos As Integer = Math.Max(InStrRev(FilePath, "\"), InStrRev(FilePath, "/"))
        Select Case Info
            Case GFIII.LastWriteTime
                Return File.GetLastWriteTime(FilePath)
            Case GFIII.Length
                Return New System.IO.FileInfo(FilePath).Length
            Case GFIII.Name
                Return Mid(FilePath, Pos + 1)
            Case Else
                Return Left(FilePath, Math.Max(Pos - 1, 0))
        End Select
    End Function

    ''' <summary>
    ''' Files and subfolders directly inside FolderPath; 0 when it is missing.
    ''' </summary>
    Public Function GetFileCount(ByVal FolderPath As String, ByVal Mode As GFCM) As Integer
        If Not Directory.Exists(FolderPath) Then Return 0
        Return Directory.GetFileSystemEntries(FolderPath).Length
    End Function

    Public Function GetFileList(ByVal FolderPath As String, ByVal Pattern As String) As String()
        If Not Directory.Exists(FolderPath) Then Return New String() {}
        Return Directory.GetFiles(FolderPath, Pattern)
    End Function

    ''' <summary>
    ''' "" when the file is missing or carries no version.
    ''' </summary>
    Public Function GetFileVersion(ByVal FilePath As String) As String
        If Not File.Exists(FilePath) Then Return ""
        Return FileVersionInfo.GetVersionInfo(FilePath).FileVersion & ""
    End Function

    Public Function GetSystemFolder() As String
        Return GetSpecialFolder(GSF.SystemFolder)
    End Function

    ''' <summary>
    ''' Free space in MB on the drive that holds FolderPath, or its nearest existing parent.
    ''' </summary>
    Public Function GetDriveFreeSpace(ByVal FolderPath As String) As Double
        Dim FullPath As String = Path.GetFullPath(Replace(FolderPath, "\", "/")) & "/"
        Dim Best As DriveInfo = Nothing
        Dim BestRoot As String = ""
        For Each Drive As DriveInfo In DriveInfo.GetDrives()
            Dim Root As String = Replace(Drive.RootDirectory.FullName, "\", "/").TrimEnd("/"c) & "/"
            If FullPath.StartsWith(Root, StringComparison.OrdinalIgnoreCase) AndAlso Drive.IsReady Then
                If Root.Length > BestRoot.Length Then
                    Best = Drive
                    BestRoot = Root
                End If
            End If
        Next
        If Best Is Nothing Then Return 0
        Return Best.AvailableFreeSpace / 1024 / 1024
    End Function

    Public Function TextFileReadAll(ByVal FilePath As String, ByVal EncodeType As FILEENCODETYPE) As String
        If Not File.Exists(FilePath) Then Return ""
        Return File.ReadAllText(FilePath, System.Text.Encoding.GetEncoding(CInt(EncodeType)))
    End Function

    Public Sub TextFileWrite(ByVal FilePath As String, ByVal Text As String, ByVal Append As Boolean, ByVal EncodeType As FILEENCODETYPE)
        Using Writer As New StreamWriter(FilePath, Append, System.Text.Encoding.GetEncoding(CInt(EncodeType)))
            Writer.Write(Text)
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites FilePath, creating its folder first when it is missing.
    ''' </summary>
    Public Sub TextWriteAll(ByVal FilePath As String, ByVal Text As String, ByVal EncodeType As FILEENCODETYPE)
        CreateFolder(GetFileInfo(FilePath, GFIII.FolderName))
        TextFileWrite(FilePath, Text, False, EncodeType)
    End Sub

    ''' <summary>
    ''' Makes the shortcut Name.lnk to Target through the shell object, in the folder Mode names
    ''' plus SubFolder ("" for none), and hands its path back in CreatePath.
    ''' </summary>
    Public Function MakeShortCutMenu(ByVal Mode As MSCMMM, ByVal SubFolder As String, ByVal Name As String, ByVal Target As String, ByVal Arguments As String, ByVal IconInfo As String, ByVal MakeFolder As Boolean, ByRef CreatePath As String) As Boolean
        Dim Shell As Object
        Dim Shortcut As Object
        Dim Folder As String
        Try
            Shell = CreateObject("WScript.Shell")
            Select Case Mode
                Case MSCMMM.CURRENTUSERS_STARTUP
                    Folder = Shell.SpecialFolders.Item("Startup")
                Case MSCMMM.ALLUSERS_PROGRAMS
                    Folder = Shell.SpecialFolders.Item("AllUsersPrograms")
                Case Else
                    Folder = Shell.SpecialFolders.Item("AllUsersDesktop")
            End Select
            If SubFolder <> "" Then Folder = Folder & "\" & SubFolder
            If Not Directory.Exists(Folder) Then
                If Not MakeFolder Then Return False
                Directory.CreateDirectory(Folder)
            End If
            CreatePath = Folder & "\" & Name & ".lnk"
            Shortcut = Shell.CreateShortcut(CreatePath)
            Shortcut.TargetPath = Target
            Shortcut.Arguments = Arguments
            Shortcut.WorkingDirectory = GetFileInfo(Target, GFIII.FolderName)
            If IconInfo <> "" Then Shortcut.IconLocation = IconInfo
            Shortcut.Save()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
