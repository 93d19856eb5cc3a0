Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Module Utils_UsefulFunctions


#Region "  NUMBER FORMAT "


    ''' <summary>
    ''' Picks a format by size: under 60 s a rounded whole number such as "42", under an hour
    ''' "mm:ss", and from an hour up hours:minutes:seconds.
    ''' </summary>
    Friend Function FormatSeconds(seconds As Double) As String
        If seconds >= 3600 Then
            ' Hours are counted in full, past 12 and past whole days. For example, 5400 s is
            ' shown as "01:30:00" and 26 hours as "26:00:00".
            Dim td As TimeSpan = TimeSpan.FromSeconds(seconds)
            Return Int(td.TotalHours).ToString("00") & td.ToString("\:mm\:ss")
        End If
        If seconds >= 60 Then
            ' The seconds become a fraction of a day formatted as a time, so 75 s gives "01:15".
            Return Date.FromOADate(seconds / 86400).ToString("mm:ss")
        End If
        Return CInt(seconds).ToString
    End Function
#End Region


#Region "  URL UTILS "

    Friend Function ConvertFTP_ToArubaHTTP(ftp As String) As String
        If String.IsNullOrEmpty(ftp) Then Return ""

        ' togli "ftp://"
        Dim work As String = ftp
        If work.StartsWith("ftp://") Then work = work.Substring(6)

        ' trova primo "/"
        Dim firstSlash As Integer = work.IndexOf("/")
        If firstSlash <= 0 Then Return ""

        Dim rest As String = work.Substring(firstSlash + 1)

        If String.IsNullOrEmpty(rest) Then Return ""

        ' separa la prima parte del percorso
        Dim secondSlash As Integer = rest.IndexOf("/")
        Dim firstFolder As String = ""
        Dim remainingPath As String = ""

        ' With no further slash the whole rest is the site name, so the result ends in "/".
        If secondSlash <= 0 Then
            firstFolder = rest
            remainingPath = ""
        Else
            firstFolder = rest.Substring(0, secondSlash)
            remainingPath = rest.Substring(secondSlash + 1)
        End If

        ' la prima parte deve iniziare con "www."
        If Not firstFolder.StartsWith("www.") Then Return ""

        ' costruisci HTTPS
        Return "https://" & firstFolder & "/" & remainingPath
    End Function

    '' ---------------------------------------------------------------------------------------
    '' --------------------        UTIL        ---------------------------------------

    Friend Function RemoveLastFolderFromUrl(url As String) As String
        If Right(url, 1) = "/" Then url = url.Remove(url.Length - 1)
        Dim slashPos As Integer = InStrRev(url, "/")
        If slashPos > 0 Then Return url.Remove(slashPos)
        Return url
    End Function


#End Region

#Region "  Check if the selected file\folder comes from the desktop"
    Private Declare Function FindWindow Lib "user32" Alias _
    "FindWindowA" (ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal _
    lpWindowName As String) As Integer

    Private Declare Function FindWindowEx Lib "user32" Alias _
    "FindWindowExA" (ByVal hWndParent As Integer, ByVal _
    hWndChildAfter As Integer, ByVal lpClassName As String, _
    <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer

    Private Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function WindowFromPoint Lib "user32" (ByVal x As Integer, ByVal y As Integer) As Integer

#Region "   KEYBOARD KEY CONTROL "
    Public Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Int32) As Int16
    ''' <summary>
    ''' The high bit means the key is down at the moment of the call; the low bit means it was
    ''' pressed since the previous query.
    ''' </summary>
    Private Const PRESSED_NOW As Integer = &H8000
    Private Const PRESSED_AFTER_PREVIOUS_CALL As Integer = &H1
    Public Const VK_LBUTTON As Integer = &H1
    Public Const VK_RBUTTON As Integer = &H2
    Public Const VK_MBUTTON As Integer = &H4
    Public Function Key(k As Integer) As Boolean
        Return ((GetAsyncKeyState(k) And PRESSED_NOW) <> 0)
    End Function
    Public Function KeyPrevious(k As Integer) As Boolean
        Return ((GetAsyncKeyState(k) And PRESSED_AFTER_PREVIOUS_CALL) <> 0)
    End Function
#End Region

    ''' <summary>
    ''' Returns "" when Get_CursorPointedIcon_Info reports an icon under the cursor, so a drop onto
    ''' a desktop icon is not taken as a drop into the desktop folder.
    ''' </summary>
    Friend Function Get_DropDestinationPath() As String
        Dim WindowUnderTheCursor As Int32 = GetWindowUnderTheCursor()
        If WindowUnderTheCursor = Get_DesktopListView_Handle() Then
            If Utils_DesktopIcons.Get_CursorPointedIcon_Info() <> "" Then Return ""
            Return GetDesktopPath()           ' = INSIDE THE DESKTOP
        End If
        Return GetWindowsExplorerPath(WindowUnderTheCursor)     ' = INSIDE A WINDOWS EXPLORER WINDOW
    End Function

    '' ------------------------------------------------------------------------ Get_DesktopListView_Handle
    Private Function Get_DesktopListView_Handle() As Int32
        Dim h1, h2 As Int32
        ' Follows the desktop's window chain by class name, from Progman to SHELLDLL_DefView to
        ' SysListView32, to get the handle of the icon list.
        h1 = FindWindow("Progman", Nothing)                                  ' Windows Explorer Process
        h2 = FindWindowEx(h1, 0, "SHELLDLL_defVIEW", Nothing)                ' Windows Explorer Render Area
        Return FindWindowEx(h2, 0, "SysListView32", Nothing)                 ' Windows Explorer List View
    End Function

    '' ---------------------------------------------------------------------------------------   RETURN DESKTOP FOLDER PATH
    Friend Function GetDesktopPath() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\"
    End Function

    '' ---------------------------------------------------------------------------------------   RETURN EXPLORER FOLDER PATH
    Private Function GetWindowsExplorerPath(hWnd As Int32) As String
        ' The window under the cursor is often a child control, so each shell window's handle is
        ' compared with that window and each of its parents in turn, stopping when GetParent
        ' returns 0.
        For Each window As SHDocVw.InternetExplorer In New SHDocVw.ShellWindows()
            Dim currentHwnd As Int32 = hWnd
            Do
                If window.HWND = currentHwnd Then
                    Dim filename As String = Path.GetFileNameWithoutExtension(window.FullName).ToLower()
                    ' A matching shell window whose program is not explorer yields "".
                    If filename.Equals("explorer") Then
                        Dim url As String = window.LocationURL
                        url = Mid(url, 6)                                            ' trim off file:
                        Dim fn As String = url.Replace("/", "\")                   ' replace / with '\'
                        If fn.StartsWith("\\\") Then fn = Mid(fn, 4)
                        fn = Uri.UnescapeDataString(fn)     ' decode %20, %23, %C3%A8 and the other escapes
                        Return fn & "\"
                    Else
                        Return ""
                    End If
                End If
                currentHwnd = GetParent(currentHwnd)
            Loop Until currentHwnd = 0
        Next
        Return ""
    End Function

    '' ---------------------------------------------------------------------------------------   GET WINDOW UNDER THE CURSOR
    Private Function GetWindowUnderTheCursor() As Int32
        Return WindowFromPoint(Cursor.Position.X, Cursor.Position.Y)
    End Function

#End Region


#Region "  WAIT KEY BLOCKS "
    '
    ' BLOCKS
    ' Sleep current message and waiting for the key release
    Public Sub WaitMouseOff()
        ' Polls every millisecond until the left, middle and right buttons are all up, blocking
        ' the calling thread meanwhile.
        Do While Key(VK_LBUTTON) Or Key(VK_MBUTTON) Or Key(VK_RBUTTON)
            SleepMyThread(1)
        Loop
    End Sub
    '
    ' Sleep current message and waiting for the key release
    Public Sub WaitKeyOff(WaitKey As Integer)
        ' Sleeps at least once, even when the key is already up.
        Do
            SleepMyThread(1)
        Loop While Key(WaitKey)
    End Sub
    '
    ' Sleep current message 
    Public Sub SleepMyThread(TimeMillisec As Int32)
        Thread.Sleep(TimeMillisec)
    End Sub
    '
    ' Beep with sound
    Friend Sub FinalBeep()
        ' Background mode returns at once while the sound keeps playing.
        My.Computer.Audio.Play(My.Resources.FadeOut, AudioPlayMode.Background)
    End Sub
#End Region

    Friend Function FtpPathToRelative(ftpPath As String) As String
        If String.IsNullOrEmpty(ftpPath) Then Return ftpPath

        ' Cerca lo schema ftp://<host>/path
        If ftpPath.StartsWith("ftp://") Then
            Dim temp As String = ftpPath.Substring(6) ' rimuove "ftp://"
            Dim firstSlash As Integer = temp.IndexOf("/")
            If firstSlash > 0 Then
                Return temp.Substring(firstSlash)
            End If
        End If

        ' Altrimenti restituisce il path così com’è
        Return ftpPath
    End Function

End Module
