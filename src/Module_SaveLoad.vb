''' <summary>
''' Stores and restores the program's settings as plain "Name=value" text files in the application
''' folder. Writers pad each name to a fixed column with PrintLine and TAB. Readers split each line
''' with ExtractParamName and convert the value with the Extract functions, which clamp it to a
''' range. The main form's bounds, its window state and SelectedFtp go through SaveUserOptions and
''' LoadUserOptions, and loading ends with LimitFormPosition so the window lands on the combined
''' screen area. FTP entries live in the shared FtpInfo array, which is copied to and from the form
''' controls by index, while RegExp is filled from RegExp.txt or, when nothing is read, from
''' built-in defaults.
''' </summary>
Module Module_SaveLoad

#Region "                 Utility to manage sub-strings     VB6 compatible"
    '----------------------------------------------------------------------------- 
    '  APPLICATION TITLE
    '----------------------------------------------------------------------------- 
    Friend Function AppTitleAndVersion(Optional ByVal Title As String = "") As String
        ' With no title given, the assembly name is used with underscores turned into spaces.
        If Title = "" Then Title = Replace(My.Application.Info.AssemblyName, "_", " ")
        Dim AppVer() As String = Split(My.Application.Info.Version.ToString(), ".")
        Return Title & " - V" & AppVer(0) & "." & AppVer(1)
    End Function
    '----------------------------------------------------------------------------- 
    'ADD A NEW STRING TO STRING ARRAY
    '----------------------------------------------------------------------------- 
    Friend Sub StringArray_AddNewString(ByRef StringArray() As String, ByVal NewString As String)
        ' Count is the current length, so ReDim Preserve to upper bound n adds exactly one slot at
        ' index n. The array must already exist, even if empty, because Count needs an instance.
        Dim n As Integer = StringArray.Count
        ReDim Preserve StringArray(n)
        StringArray(n) = NewString
    End Sub
    ''' <summary>
    ''' Grows the array one slot per appended string and keeps the original order; an empty
    ''' NewString leaves the array unchanged.
    ''' </summary>
    Friend Sub StringArray_AddNewStringArray(ByRef StringArray() As String, ByVal NewString() As String)
        Dim n As Integer = StringArray.Count
        For Each s As String In NewString
            ReDim Preserve StringArray(n)
            StringArray(n) = s
            n += 1
        Next
    End Sub
    '----------------------------------------------------------------------------- 
    'CONVERT STRING TO FLOATNG POINT
    '-----------------------------------------------------------------------------
    Friend Function StrToFloat(ByVal s As String) As Double
        ' Val reads only a period as the decimal separator, whatever the culture, so commas are
        ' swapped first: "3,5" becomes "3.5" and returns 3.5. Text that is not numeric gives 0.
        Return Val(Replace(s, ",", "."))
    End Function
    '----------------------------------------------------------------------------- 
    'CONVERT FLOATING POINT TO STRING
    '----------------------------------------------------------------------------- 
    Friend Function FloatToStr(ByVal n As Double) As String
        ' Str always writes a period and puts a leading space before non-negative numbers, which
        ' Trim removes. Str(0.5) gives " .5", which becomes ".5" and then "0.5".
        Dim s As String = Trim(Str(n))
        If Left(s, 1) = "." Then s = "0" & s
        Return s
    End Function
    '----------------------------------------------------------------------------- 
    'CONVERT BOOLEAN TO STRING
    '----------------------------------------------------------------------------- 
    Friend Function BoolToStr(ByVal b As Boolean) As String
        ' "1" and "0" are the forms ExtractBoolean reads back.
        If b Then Return "1" Else Return "0"
    End Function
    '----------------------------------------------------------------------------- 
    'EXTRACT PARAM NAME FROM A STRING
    '----------------------------------------------------------------------------- 
    Friend Function ExtractParamName(ByRef s As String) As String
        ' Splits at the first "=" only and replaces the caller's string with the trimmed value
        ' part, so "Top=      120" returns "Top" and leaves "120". Any later "=" stays in the
        ' value. A line that starts with "=" returns an empty name. A line with no "=", such as
        ' "FTP INFO", returns the whole trimmed line and empties s.
        Dim Index As Integer = InStr(s, "=")
        Dim Name As String
        If Index > 0 Then
            Name = Trim(Left(s, Index - 1))
            s = Trim(Mid(s, Index + 1))
        Else
            Name = Trim(s)
            s = ""
        End If
        Return Name
    End Function
    '----------------------------------------------------------------------------- 
    'EXTRACT BOOLEAN FROM A STRING
    '----------------------------------------------------------------------------- 
    Friend Function ExtractBoolean(ByRef s As String) As Boolean
        ' Any non-zero number counts as True; an empty or non-numeric value gives Val = 0, which
        ' is False.
        Return Val(s) <> 0
    End Function
    '----------------------------------------------------------------------------- 
    'EXTRACT INTEGER FROM A STRING
    '----------------------------------------------------------------------------- 
    Friend Function ExtractInteger(ByRef s As String, ByVal min As Integer, ByVal max As Integer) As Integer
        ' CInt rounds the Val result before clamping, so "2.7" gives 3. A value beyond Integer's
        ' range raises OverflowException here instead of being clamped. With max 10000, "12000"
        ' returns 10000.
        Dim i As Integer = CInt(Val(s))
        If i < min Then i = min
        If i > max Then i = max
        Return i
    End Function
    '----------------------------------------------------------------------------- 
    'EXTRACT DOUBLE FROM A STRING
    '----------------------------------------------------------------------------- 
    Friend Function ExtractDouble(ByRef s As String, ByVal min As Double, ByVal max As Double) As Double
        ' Same clamp as ExtractInteger, without rounding.
        Dim d As Double = Val(s)
        If d < min Then d = min
        If d > max Then d = max
        Return d
    End Function
    '----------------------------------------------------------------------------- 
    'EXTRACT SINGLE FROM A STRING
    '----------------------------------------------------------------------------- 
    Friend Function ExtractSingle(ByRef s As String, ByVal min As Single, ByVal max As Single) As Single
        ' Narrowed to Single before clamping.
        Dim f As Single = CSng(Val(s))
        If f < min Then f = min
        If f > max Then f = max
        Return f
    End Function
#End Region

#Region "               LIMIT THE POSITION OF A WINDOWS.FORMS.FORM   "
    ''' <summary>
    ''' Union of all screens' working areas. It is never reset, so each GetMaxScreenBounds call can
    ''' only widen it.
    ''' </summary>
    Private SB As Rectangle
    '-----------------------------------------------------------------------------
    '  LIMIT THE FORM RECTANGLE:  we want all form title bar....
    '-----------------------------------------------------------------------------
    Friend Sub LimitFormPosition(ByVal f As Form)
        ' Maximized or minimized forms keep their bounds; only a normal window is moved or
        ' resized.
        If f.WindowState <> FormWindowState.Normal Then Return

        ' Determine the screen real estate, maximum screen Bounds
        GetMaxScreenBounds()
        ' SB must be computed first, because EnsureFormVisible reads it.
        EnsureFormVisible(f)

    End Sub
    Private Sub GetMaxScreenBounds()
        For Each scrn As Screen In Screen.AllScreens
            ' Two 1920x1040 working areas at (0,0) and (1920,0) give SB = (0,0,3840,1040). Any gap
            ' between monitors of different heights falls inside the union.
            SB = Rectangle.Union(SB, scrn.WorkingArea)
        Next
    End Sub
    ' Ensure loaded form is visible with respect to working area
    Private Sub EnsureFormVisible(ByVal frm As Form)
        With frm
            ' Trap form being too big
            .Width = Math.Min(.Width, SB.Width)
            .Height = Math.Min(.Height, SB.Height)

            ' Form doesn't trigger the Screen.FromControl to return a screen... attempts to center form to screen
            .Width = Math.Max(.Width, 32)
            .Height = Math.Max(.Height, 24)

            ' Ensure form will have a screen to appear upon... disallow negative screen placement
            .Left = Math.Min(.Left, SB.Right - 50)
            .Top = Math.Min(.Top, SB.Bottom - 100)
            ' Keeps at least 100 px of the form's right side inside the left edge, and lets the
            ' top rise only 10 px above the area. With SB.Left = 0, Width = 800 and Left = -900,
            ' Left becomes max(-900, -700) = -700. These Max calls run after the Min calls, so
            ' they win if the two limits conflict.
            .Left = Math.Max(.Left, SB.Left + 100 - .Width)
            .Top = Math.Max(.Top, SB.Top - 10)
        End With
    End Sub
    Friend Function GetFormRectangle(ByVal frm As Form) As Rectangle
        ' For a maximized or minimized form, RestoreBounds gives the normal-state rectangle, so
        ' the restored size is what gets saved.
        If frm.WindowState = FormWindowState.Normal Then Return frm.Bounds
        Return frm.RestoreBounds
    End Function
#End Region

#Region "                 SAVE LOAD APPLICATION USER OPTIONS "
    '-----------------------------------------------------------------------------
    'SAVE FORM POSITION
    '-----------------------------------------------------------------------------
    Friend Sub SaveUserOptions()
        ' Writes a temp file first and copies it over UserOptions.txt only after every line is
        ' written, so a failure partway leaves the previous options file untouched.
        Dim FileNum As Integer
        Dim FilePath As String
        FilePath = My.Application.Info.DirectoryPath & "\UserOptions_Temp.txt"
        ' Removes any temp file left by an earlier failed run.
        File_KillFile(FilePath)
        FileNum = FreeFile()
        Try
            FileOpen(FileNum, FilePath, OpenMode.Output)
            PrintLine(FileNum, "User options")
            PrintLine(FileNum, "======================================")
            Dim rct As Rectangle = GetFormRectangle(Form_Main)
            ' TAB(30) pads so the value starts at column 30; ExtractParamName trims that padding
            ' when reading.
            PrintLine(FileNum, "Top=", TAB(30), FloatToStr(rct.Top))
            PrintLine(FileNum, "Left=", TAB(30), FloatToStr(rct.Left))
            PrintLine(FileNum, "Width=", TAB(30), FloatToStr(rct.Width))
            PrintLine(FileNum, "Height=", TAB(30), FloatToStr(rct.Height))
            ' Stored as the FormWindowState number: 0 Normal, 1 Minimized, 2 Maximized.
            PrintLine(FileNum, "WindowState=", TAB(30), FloatToStr(CInt(Form_Main.WindowState)))
            PrintLine(FileNum, "SelectedFtp=", TAB(30), FloatToStr(SelectedFtp))
            PrintLine(FileNum, "AutomaticPath=", TAB(30), BoolToStr(Form_Main.CheckBox_AutoHttp.Checked))
            ' Closed before the copy so that all buffered lines are on disk.
            FileClose(FileNum)
            My.Computer.FileSystem.CopyFile(FilePath, My.Application.Info.DirectoryPath & "\UserOptions.txt", True)
            File_KillFile(FilePath)
        Catch
            ' do nothing on error
        End Try
        ' Cleanup for the failure path; errors here are ignored, including when the file is
        ' already closed and deleted.
        Try
            FileClose(FileNum)
            File_KillFile(FilePath)
        Catch
        End Try
    End Sub
    '-----------------------------------------------------------------------------
    'READ FORM POSITION
    '-----------------------------------------------------------------------------
    Friend Sub LoadUserOptions()

        ' Zero defaults stand in for any key missing from the file; LimitFormPosition at the end
        ' raises the size to its minimum and moves the form on screen.
        Form_Main.Top = 0
        Form_Main.Left = 0
        Form_Main.Width = 0
        Form_Main.Height = 0
        Form_Main.CheckBox_AutoHttp.Checked = True


        Dim FilePath As String = My.Application.Info.DirectoryPath & "\UserOptions.txt"
        If FileExists(FilePath) Then
            Dim FileNum As Integer = FreeFile()
            ' Read-only shared access so another open handle on the file does not block loading.
            FileOpen(FileNum, FilePath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

            Dim L As String
            Dim P As String
            While Not EOF(FileNum)
                L = LineInput(FileNum)
                ' After this call, L holds only the value text.
                P = ExtractParamName(L)

                If P = "Top" Then
                    ' Clamped to 0..10000, so a negative position saved from a monitor left of or
                    ' above the primary one is read back as 0.
                    Form_Main.Top = ExtractInteger(L, 0, 10000)
                ElseIf P = "Left" Then
                    Form_Main.Left = ExtractInteger(L, 0, 10000)
                ElseIf P = "Width" Then
                    Form_Main.Width = ExtractInteger(L, 0, 10000)
                ElseIf P = "Height" Then
                    Form_Main.Height = ExtractInteger(L, 0, 10000)
                ElseIf P = "WindowState" Then
                    ' The range 0..2 covers the three window states; "5" is read as Maximized.
                    Form_Main.WindowState = CType(ExtractInteger(L, 0, 2), FormWindowState)
                ElseIf P = "SelectedFtp" Then
                    ' Not checked against FtpInfo's length here; the FTP index routines ignore
                    ' indexes out of range.
                    SelectedFtp = ExtractInteger(L, 0, 999)
                End If

            End While
            FileClose(FileNum)
        End If
        ' Runs after every key is applied; if WindowState was restored as non-Normal, it returns
        ' without changing anything.
        LimitFormPosition(Form_Main)

    End Sub


#End Region

#Region "                 SAVE LOAD FTP INFO "
    '-----------------------------------------------------------------------------
    ' STRUCTURE WITH FTP INFO DATA   
    '----------------------------------------------------------------------------- 
    Friend Structure FtpInfo_Struct
        ''' <summary>
        ''' One FTP site entry. StoreFTPData treats FTP_Folder as the key that identifies it.
        ''' </summary>
        Public UserName As String
        Public Password As String
        Public FTP_Folder As String
        Public HTTP_Folder As String
        Public AutoHttpPath As Boolean
    End Structure
    ''' <summary>
    ''' Index into FtpInfo. It is persisted in UserOptions.txt and set to the newest slot when
    ''' StoreFTPData appends an entry.
    ''' </summary>
    Friend SelectedFtp As Integer
    '-----------------------------------------------------------------------------
    '  MOVE DATA   FTPINFO --> FORM CONTROLS
    '----------------------------------------------------------------------------- 
    Friend FtpInfo() As FtpInfo_Struct
    ''' <summary>
    ''' An index outside 0 to the last slot is ignored, so a stale SelectedFtp leaves the controls
    ''' as they are.
    ''' </summary>
    Friend Sub FTPData_To_FormControls(ByVal index As Integer)
        If index < 0 Or index > FtpInfo.GetLength(0) - 1 Then Return
        With FtpInfo(index)
            Form_Main.txtUserName.Text = .UserName
            Form_Main.txtPassword.Text = .Password
            Form_Main.txtFtpFolder.Text = .FTP_Folder
            Form_Main.txtHttpFolder.Text = .HTTP_Folder
            Form_Main.CheckBox_AutoHttp.Checked = .AutoHttpPath
        End With
    End Sub
    '-----------------------------------------------------------------------------
    '  MOVE DATA IN THE FORM CONTROLS   FORM CONTROLS --> FTPINFO
    '-----------------------------------------------------------------------------
    Friend Sub FormControls_To_FTPData(ByVal index As Integer)
        If index < 0 Or index > FtpInfo.GetLength(0) - 1 Then Return
        ' With on an array element of structure type writes straight into that element, so the
        ' array itself is updated.
        With FtpInfo(index)
            .UserName = Form_Main.txtUserName.Text
            .Password = Form_Main.txtPassword.Text
            .FTP_Folder = Form_Main.txtFtpFolder.Text
            .HTTP_Folder = Form_Main.txtHttpFolder.Text
            .AutoHttpPath = Form_Main.CheckBox_AutoHttp.Checked
        End With
    End Sub
    '-----------------------------------------------------------------------------
    'DELETE  ITEM FROM FTP INFO STRUCTURE
    '----------------------------------------------------------------------------- 
    Friend Sub DeleteFtpInfo(ByVal index As Integer)
        ' Shifts later entries down one slot and then drops the last one. With three entries,
        ' deleting index 0 copies 1 to 0 and 2 to 1, then ReDim keeps upper bound 1. Deleting the
        ' only entry leaves an empty array. Neither the file nor SelectedFtp is updated here.
        If index < 0 Or index > FtpInfo.GetLength(0) - 1 Then Return
        For i As Integer = index To FtpInfo.Count - 2
            FtpInfo(i) = FtpInfo(i + 1)
        Next
        ReDim Preserve FtpInfo(FtpInfo.GetLength(0) - 2)
    End Sub
    ''' <summary>
    ''' Blanks credentials in memory only; they leave the file only after the next Save_FtpInfo.
    ''' </summary>
    Friend Sub ClearPrivateData()
        For i As Integer = 0 To FtpInfo.Count - 1

            FtpInfo(i).UserName = ""
            FtpInfo(i).Password = ""

        Next
    End Sub
    '-----------------------------------------------------------------------------
    'ADD OR SAVE A ITEM  TO FTP INFO STRUCTURE
    '----------------------------------------------------------------------------- 
    Friend Sub StoreFTPData()
        For i As Integer = 0 To FtpInfo.Count - 1
            ' An entry whose FTP_Folder matches the textbox exactly is overwritten and saved;
            ' SelectedFtp is not changed in that branch.
            If FtpInfo(i).FTP_Folder = Form_Main.txtFtpFolder.Text Then
                FormControls_To_FTPData(i)
                Save_FtpInfo()
                Return
            End If
        Next
        ' GetLength(0) is the current count, so ReDim to that upper bound appends one slot.
        Dim new_index As Integer = FtpInfo.GetLength(0)
        ReDim Preserve FtpInfo(new_index)
        FormControls_To_FTPData(new_index)
        Save_FtpInfo()
        ' Set after saving, so the new selection reaches disk only with the next SaveUserOptions.
        SelectedFtp = new_index
    End Sub
    '-----------------------------------------------------------------------------
    '  SAVE THE STRUCTURE FTPINFO INTO THE FILE
    '----------------------------------------------------------------------------- 
    Friend Sub Save_FtpInfo()
        'delete if exists
        Dim FilePath As String = My.Application.Info.DirectoryPath & "\FtpInfo.txt"
        ' The whole array is rewritten each time, so deleted entries disappear from the file.
        File_KillFile(FilePath)
        Dim FileNum As Integer = FreeFile()
        Try
            FileOpen(FileNum, FilePath, OpenMode.Output)
            For i As Integer = 0 To FtpInfo.GetLength(0) - 1
                PrintLine(FileNum, "==========================================================================")
                ' Every block starts with an "FTP INFO" line, which Load_FtpInfo uses to open a
                ' new entry. The "=" rule lines parse to an empty name and are ignored.
                PrintLine(FileNum, "FTP INFO")
                PrintLine(FileNum, "==========================================================================")
                ' TAB(20) padding is trimmed off again by ExtractParamName when loading.
                PrintLine(FileNum, "FTP_Folder=", TAB(20), FtpInfo(i).FTP_Folder)
                PrintLine(FileNum, "UserName=", TAB(20), FtpInfo(i).UserName)
                PrintLine(FileNum, "Password=", TAB(20), FtpInfo(i).Password)
                PrintLine(FileNum, "HTTP_Folder=", TAB(20), FtpInfo(i).HTTP_Folder)
                PrintLine(FileNum, "AutomaticPath=", TAB(20), BoolToStr(FtpInfo(i).AutoHttpPath))
                PrintLine(FileNum, "")
            Next
        Catch
            MsgBox("Error writing the file: ""FtpInfo.txt""")
        End Try
        ' Runs after both success and failure, so the file number is always released.
        FileClose(FileNum)
    End Sub
    '-----------------------------------------------------------------------------
    '  READ THE STRUCTURE FTPINFO FROM THE FILE
    '----------------------------------------------------------------------------- 
    Friend Sub Load_FtpInfo()
        ' Holds the slot that receives field lines. A field line that comes before any "FTP INFO"
        ' header indexes an empty array and ends in the error message.
        Dim index As Integer
        Dim FilePath As String = My.Application.Info.DirectoryPath & "\FtpInfo.txt"
        If FileExists(FilePath) Then
            Dim FileNum As Integer = FreeFile()
            Try
                ' The array is replaced only when the file exists; otherwise the previous contents
                ' remain.
                FtpInfo = New FtpInfo_Struct() {}
                FileOpen(FileNum, FilePath, OpenMode.Input)
                While Not EOF(FileNum)
                    Dim S As String = Trim(LineInput(FileNum))
                    Dim p As String = ExtractParamName(S)

                    Select Case p
                        Case "FTP INFO"
                            ' Each header appends a slot and points index at it, so the second
                            ' header sends the fields after it to index 1.
                            index = FtpInfo.GetLength(0)
                            ReDim Preserve FtpInfo(index)
                        Case "FTP_Folder"
                            FtpInfo(index).FTP_Folder = S
                        Case "UserName"
                            FtpInfo(index).UserName = S
                        Case "Password"
                            FtpInfo(index).Password = S
                        Case "HTTP_Folder"
                            FtpInfo(index).HTTP_Folder = S
                        Case "AutomaticPath"
                            ' "1" gives True and "0" gives False, matching BoolToStr.
                            FtpInfo(index).AutoHttpPath = ExtractBoolean(S)
                    End Select
                End While
                FileClose(FileNum)
            Catch
                FileClose(FileNum)
                MsgBox("Error reading the file: ""FtpInfo.txt""")
            End Try
        End If
    End Sub
#End Region

#Region "               REGULAR EXPRESSIONS - SAVE LOAD  "

    ''' <summary>
    ''' Built-in patterns, used when RegExp.txt yields none. Callers read the named groups (dir,
    ''' permission, size, timestamp, name and others).
    ''' </summary>
    Private Sub SetDefaultRegexp()

        ' Upper bound 7 gives eight slots, indexes 0 to 7.
        ReDim RegExp(7)

        ' Indexes 0 to 3 match permission-string listings with a link count, owner and group,
        ' size, date and name. Even indexes expect a four-digit year and odd ones an hh:mm time; 0
        ' and 1 take word owners, 2 and 3 a single numeric field.
        RegExp(0) = "(?<dir>[\-d])(?<permission>([\-r][\-w][\-xs]){3})(?<usernum>\s+\d+)(?<users>\s+\w+\s+\w+\s+)(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{4})\s+(?<name>.+)"
        RegExp(1) = "(?<dir>[\-d])(?<permission>([\-r][\-w][\-xs]){3})(?<usernum>\s+\d+)(?<users>\s+\w+\s+\w+\s+)(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{1,2}:\d{2})\s+(?<name>.+)"
        RegExp(2) = "(?<dir>[\-d])(?<permission>([\-r][\-w][\-xs]){3})(?<usernum>\s+\d+)(?<users>\s+\d+\s+)(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{4})\s+(?<name>.+)"
        RegExp(3) = "(?<dir>[\-d])(?<permission>([\-r][\-w][\-xs]){3})(?<usernum>\s+\d+)(?<users>\s+\d+\s+)(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{1,2}:\d{2})\s+(?<name>.+)"
        ' Uses a different column layout with ctbit and size2 groups and has no usernum or users
        ' group.
        RegExp(4) = "(?<dir>[\-d])(?<permission>([\-r][\-w][\-xs]){3})(\s+)(?<size>(\d+))(\s+)(?<ctbit>(\w+\s\w+))(\s+)(?<size2>(\d+))\s+(?<timestamp>\w+\s+\d+\s+\d{2}:\d{2})\s+(?<name>.+)"

        ' Matches "MM-DD-YY hh:mmAM" lines, where either a bracketed word such as <DIR> or a size
        ' follows; both are optional.
        RegExp(5) = "(?<timestamp>\d{2}\-\d{2}\-\d{2}\s+\d{2}:\d{2}[Aa|Pp][mM])\s+(?<dir>\<\w+\>){0,1}(?<size>\d+){0,1}\s+(?<name>.+)"

        ' Same as indexes 0 and 1, except the owner field may contain dots.
        RegExp(6) = "(?<dir>[\-d])(?<permission>([\-r][\-w][\-xs]){3})(?<usernum>\s+\d+)(?<users>\s+\w+\.+\w+\s+\w+\s+)(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{4})\s+(?<name>.+)"
        RegExp(7) = "(?<dir>[\-d])(?<permission>([\-r][\-w][\-xs]){3})(?<usernum>\s+\d+)(?<users>\s+\w+\.+\w+\s+\w+\s+)(?<size>\d+)\s+(?<timestamp>\w+\s+\d+\s+\d{1,2}:\d{2})\s+(?<name>.+)"

    End Sub
    ''' <summary>
    ''' Filled by Load_RegularExpressions and written out by Save_RegularExpressions.
    ''' </summary>
    Friend RegExp() As String
    '-----------------------------------------------------------------------------
    '  SAVE THE DEFAULT REGULAR EXPRESSIONS TO FILE
    '-----------------------------------------------------------------------------
    Friend Sub Save_RegularExpressions()
        Dim FilePath As String = My.Application.Info.DirectoryPath & "\RegExp.txt"
        ' The file is always rebuilt from the current array.
        File_KillFile(FilePath)
        Dim FileNum As Integer = FreeFile()
        FileOpen(FileNum, FilePath, OpenMode.Output)
        ' Loading ignores these help lines, because only lines whose name is exactly "RegExp" are
        ' read.
        PrintLine(FileNum, "==============================================================================================")
        PrintLine(FileNum, "  ""Regular Epressions"" used to decode directory lines")
        PrintLine(FileNum, "==============================================================================================")
        PrintLine(FileNum, "")
        PrintLine(FileNum, "   A large number of directory formats are well decoded with the following expressions")
        PrintLine(FileNum, "  but since UNIX / LINUX and DOS sites are using many undocumented directory formats")
        PrintLine(FileNum, "  new directory formats can be implemented adding new lines or editing them.")
        PrintLine(FileNum, "")
        PrintLine(FileNum, "  The expressions are used to extract the following groups:")
        PrintLine(FileNum, "   - dir")
        PrintLine(FileNum, "   - permission")
        PrintLine(FileNum, "   - usernum")
        PrintLine(FileNum, "   - users")
        PrintLine(FileNum, "   - timestamp")
        PrintLine(FileNum, "   - name")
        PrintLine(FileNum, "")
        PrintLine(FileNum, "  Lines 1 to 4 are used for the most usual formats")
        PrintLine(FileNum, "  Lines 5 to 6 are used for strange formats without the ""users"" informations ")
        PrintLine(FileNum, "  Lines 7 to 8 are used for the strange ""users"" format used by the ""Register.it"" provider")
        PrintLine(FileNum, "")
        PrintLine(FileNum, "  To restore the default formats delete this file and then open and close the FastFTP program.")
        PrintLine(FileNum, "")
        PrintLine(FileNum, "==============================================================================================")
        For i As Integer = 0 To RegExp.Count - 1
            ' The space after "=" is trimmed on load, and since the split uses only the first "=",
            ' a pattern may contain "=" itself.
            PrintLine(FileNum, "RegExp= " & RegExp(i))
        Next
        ' This routine has no Try, so file errors reach the caller.
        FileClose(FileNum)
    End Sub
    '-----------------------------------------------------------------------------
    '  LOAD REGULAR EXPRESSIONS FROM FILE
    '-----------------------------------------------------------------------------
    Friend Sub Load_RegularExpressions()

        ' Starts empty, so a missing file or one with no RegExp lines leaves Count at 0.
        ReDim RegExp(-1)

        Dim FilePath As String = My.Application.Info.DirectoryPath & "\RegExp.txt"
        If FileExists(FilePath) Then
            Try
                Dim FileNum As Integer = FreeFile()
                Dim index As Integer
                FileOpen(FileNum, FilePath, OpenMode.Input)
                While Not EOF(FileNum)
                    Dim S As String = Trim(LineInput(FileNum))
                    Dim P As String = ExtractParamName(S)
                    If P = "RegExp" Then
                        ' Appends one slot per RegExp line, keeping the file order.
                        index = RegExp.Count
                        ReDim Preserve RegExp(index)
                        RegExp(index) = S
                    End If
                End While
                FileClose(FileNum)
            Catch
                ' Patterns read before the error are kept; if none were read, the defaults below
                ' apply.
                MsgBox("Error reading the file: ""RegExp.txt""")
            End Try
        End If

        ' Defaults are only loaded here; they reach the file when Save_RegularExpressions is
        ' called.
        If RegExp.Count = 0 Then SetDefaultRegexp()

    End Sub
#End Region

End Module
