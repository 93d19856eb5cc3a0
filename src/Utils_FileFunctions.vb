Imports System.IO


Module Utils_FileFunctions

    ' ___________________________________________________________________________
    ' Warning: GetPath do not interpret the last piece as a folder
    '
    '             GetPath("E:\ROOT\")         >>>   "E:\ROOT\"
    '

    ' Return the path (removing only the last piece)
    Friend Function GetPath(ByVal str As String) As String
        Try
            ' GetDirectoryName drops the last piece and returns no trailing backslash, so one is
            ' added: "E:\ROOT\a.txt" gives "E:\ROOT\". A name with no folder gives "", and a root,
            ' where GetDirectoryName returns Nothing, is returned as it is. On invalid path
            ' characters it throws and the input is returned unchanged.
            Dim folder As String = Path.GetDirectoryName(str)
            If folder Is Nothing Then Return str
            If folder = "" OrElse folder.EndsWith("\") Then Return folder
            Return folder & "\"
        Catch
            Return str
        End Try
    End Function

    ' Return the last folder of the path
    Friend Function GetLastFolder(ByVal str As String) As String
        Dim pos As Integer
        Dim t As String = ""

        ' get the part before the slash
        Try
            t = Path.GetDirectoryName(str)
        Catch
        End Try
        ' GetDirectoryName returns Nothing for a root path. If it threw, t stays "" and the check
        ' below falls back to the input.
        If t Is nothing Then t = str

        ' find the path before the last piece...
        pos = InStrRev(t, "\")
        ' "E:\ROOT\SUB\f.txt" gives t = "E:\ROOT\SUB" and then "SUB".
        If pos > 1 Then
            ' then return only the last piece
            t = Mid(t, pos + 1)
        End If
        If t = "" Then t = str
        Return t
    End Function

    ' Return only the file name
    Friend Function GetName(ByVal str As String) As String
        On Error Resume Next
        Return Path.GetFileName(str)
    End Function

    ' Check if a file exists
    Friend Function FileExists(ByVal fileName As String) _
           As Boolean
        Return My.Computer.FileSystem.FileExists(fileName)
    End Function

    ' Safely delete a file (no errors if not there or locked)
    Friend Sub File_KillFile(ByRef FileName As String)
        On Error Resume Next
        If Not My.Computer.FileSystem.FileExists(FileName) Then Exit Sub
        ' Clearing the attributes first lets Kill remove read-only files. A locked file is left in
        ' place without an error.
        SetAttr(FileName, FileAttribute.Normal)
        Kill(FileName)
    End Sub

    ' Safely create an empty file
    Friend Sub File_CreateEmptyFile(ByVal FilePathAndName As String)
        On Error Resume Next
        File_KillFile(FilePathAndName)
        Dim fsNewFile As Stream = IO.File.Create(FilePathAndName)
        fsNewFile.Close()
    End Sub

    ' Check if a folder exists (adding case Floppy, because a floppy not mounted returns false)
    ' Non accetta i simboli speciali "CON" e "RESERVED"
    Friend Function FolderExists(ByVal FolderName As String) As Boolean
        If FolderName.Length < 2 Then Return False
        FolderName = LCase(FolderName)
        Select Case FolderName
            ' Drive roots a: to k: always count as existing, without touching the drive.
            ' Lowercasing lets "C:\" match as well.
            Case "a:\", "b:\", "c:\", "d:\", "e:\", "f:\", "g:\", "h:\", "i:\", "j:\", "k:\" : Return True
        End Select
        Return My.Computer.FileSystem.DirectoryExists(FolderName)
    End Function

    ' Safely create a folder and the subfolders
    Friend Sub TestAndCreateFolder(ByVal FolderName As String)
        On Error Resume Next
        If Not FolderExists(FolderName) Then
            ' The trailing backslash lets the loop reach the last piece too. "C:\A\B" checks
            ' "C:\", "C:\A\" and "C:\A\B\" in that order, so parents are created first. Existing
            ' folders get the Archive attribute added to the ones they have, and a failing step is
            ' skipped.
            If Right(FolderName, 1) <> "\" Then FolderName = FolderName & "\"
            Dim pos As Integer = InStr(1, FolderName, "\")
            Do While pos > 0
                Dim FolderPart As String = Left(FolderName, pos)
                If FolderExists(FolderPart) Then
                    File.SetAttributes(FolderPart, File.GetAttributes(FolderPart) Or FileAttributes.Archive)
                Else
                    My.Computer.FileSystem.CreateDirectory(FolderPart)
                End If
                pos = InStr(pos + 1, FolderName, "\")
            Loop
        End If
    End Sub



End Module
