' Reads the name, position, rectangle and state of each desktop icon by querying the shell's list
' view, which belongs to another process. List-view messages that fill a structure need an address
' that is valid inside the owning process. So GetDesktopIcons allocates one block there, writes
' each request into it, sends the message and reads the answer back into pinned local arrays. The
' two cursor functions call GetDesktopIcons afresh on every call and report the first icon whose
' rectangle contains the cursor position, or "" when none does.
Imports System.Runtime.InteropServices
Imports System.Drawing

Module Utils_DesktopIcons

    ' _________________________________________________________________________
    '
    Private Const LVM_FIRST As UInteger = &H1000
    Private Const LVM_GETITEMCOUNT As UInteger = (LVM_FIRST + 4)
    Private Const LVM_GETITEMRECT As UInteger = (LVM_FIRST + 14)
    Private Const LVM_GETITEMSTATE As UInteger = (LVM_FIRST + 44)
    Private Const LVM_GETITEMTEXT As UInteger = (LVM_FIRST + 45)
    Private Const LVM_GETITEMW As UInteger = (LVM_FIRST + 75)
    Private Const LVM_GETITEMPOSITION As UInteger = (LVM_FIRST + 16)
    Private Const PROCESS_VM_OPERATION As UInteger = (&H8)
    Private Const PROCESS_VM_READ As UInteger = (&H10)
    Private Const PROCESS_VM_WRITE As UInteger = (&H20)
    Private Const MEM_COMMIT As UInteger = &H1000
    Private Const MEM_RELEASE As UInteger = &H8000
    Private Const MEM_RESERVE As UInteger = &H2000
    Private Const PAGE_READWRITE As UInteger = &H4
    Private Const LVIF_TEXT As Integer = &H1
    Private Const LVIS_FOCUSED As UInteger = &H1
    Private Const LVIS_SELECTED As UInteger = &H2
    Private Const LVIS_CUT As UInteger = &H4
    Private Const LVIS_DROPHILITED As UInteger = &H8
    Private Const LVIR_BOUNDS As UInteger = 0
    Private Const LVIR_ICON As UInteger = 1
    Private Const LVIR_LABEL As UInteger = 2
    Private Const LVIR_SELECTBOUNDS As UInteger = 3

    Private Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure

    Private Structure RECTAPI
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure

    Private Structure LVITEM
        Dim mask As Integer
        Dim iItem As Integer
        Dim iSubItem As Integer
        Dim state As Integer
        Dim stateMask As Integer
        Dim pszText As IntPtr
        Dim cchTextMax As Integer
        Dim iImage As Integer
        Dim lParam As IntPtr
        Dim iIndent As Integer
        Dim iGroupId As Integer
        Dim cColumns As Integer
        Dim puColumns As IntPtr
    End Structure

    ''' <summary>
    ''' IconRect is built from the list view's select bounds. IconState holds only the focused,
    ''' selected, cut and drop-highlighted bits asked for in GetDesktopIcons.
    ''' </summary>
    Friend Structure IconParams
        Dim IconName As String
        Dim IconLocation As Point
        Dim IconRect As Rectangle
        Dim IconState As Integer
    End Structure

    ' _________________________________________________________________________
    '
    Private Declare Function VirtualAllocEx Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal lpAddress As IntPtr, ByVal dwSize As UInt32, ByVal flAllocationType As UInt32, ByVal flProtect As UInt32) As IntPtr
    Private Declare Function VirtualFreeEx Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal lpAddress As IntPtr, ByVal dwSize As UInt32, ByVal dwFreeType As UInt32) As Boolean
    Private Declare Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Boolean
    Private Declare Function WriteProcessMemory Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal lpBaseAddress As IntPtr, ByVal lpBuffer As IntPtr, ByVal nSize As Integer, ByRef vNumberOfBytesRead As UInt32) As Boolean
    Private Declare Function ReadProcessMemory Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal lpBaseAddress As IntPtr, ByVal lpBuffer As IntPtr, ByVal nSize As Integer, ByRef vNumberOfBytesRead As UInt32) As Boolean
    Private Declare Function OpenProcess Lib "kernel32.dll" (ByVal dwDesiredAccess As UInt32, ByVal bInheritHandle As Boolean, ByVal dwProcessId As UInt32) As IntPtr
    Private Declare Auto Function SendMessage Lib "user32.DLL" (ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
    Private Declare Auto Function FindWindow Lib "user32.DLL" (ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    Private Declare Auto Function FindWindowEx Lib "user32.DLL" (ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpszWindow As String) As IntPtr
    Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef dwProcessId As UInt32) As UInt32

    ' _________________________________________________________________________
    ' Main : Get Desktop Icons
    '
    Friend Function GetDesktopIcons() As IconParams()
        Dim ItemCount As Integer
        Dim Bytes(511) As Byte
        Dim pid As UInt32, iBytes As UInt32
        Dim LVI(0) As LVITEM
        Dim PLVI As IntPtr
        Dim RVI() As RECTAPI
        Dim hWndLV As IntPtr
        Dim Attach As IntPtr, NullPos As Integer
        Dim PPC() As Point

        ' The chain Progman, then SHELLDLL_DefView, then SysListView32 "FolderView" leads to the
        ' list view that shows the desktop icons.
        hWndLV = FindWindow("Progman", "Program Manager")
        hWndLV = FindWindowEx(hWndLV, Nothing, "SHELLDLL_DefView", Nothing)
        hWndLV = FindWindowEx(hWndLV, Nothing, "SysListView32", "FolderView")
        ItemCount = SendMessage(hWndLV, LVM_GETITEMCOUNT, 0, 0)
        ' The array is sized from the item count, so 12 icons give indexes 0 to 11. A count of 0
        ' gives an empty array, and the loop below does not run.
        ReDim GetDesktopIcons(ItemCount - 1)

        GetWindowThreadProcessId(hWndLV, pid)
        Attach = OpenProcess(PROCESS_VM_OPERATION Or PROCESS_VM_READ Or PROCESS_VM_WRITE, False, pid)
        ' One 4096-byte block in the list view's process serves every request. It holds the LVITEM
        ' at its start and the 512-byte text buffer right after it. The position and rectangle
        ' replies are also written at its start.
        PLVI = VirtualAllocEx(Attach, IntPtr.Zero, 4096, MEM_COMMIT Or MEM_RESERVE, PAGE_READWRITE)
        ' The local arrays stay pinned while their addresses are used, so the collector cannot
        ' move them between taking the address and the copy.
        Dim PinLVI As GCHandle = GCHandle.Alloc(LVI, GCHandleType.Pinned)
        Dim PinBytes As GCHandle = GCHandle.Alloc(Bytes, GCHandleType.Pinned)
        Dim PinPPC, PinRVI As GCHandle

        Try

            For Index As Integer = 0 To ItemCount - 1
                LVI(0).mask = LVIF_TEXT
                LVI(0).iItem = Index
                LVI(0).iSubItem = 0
                ' The limit is in UTF-16 characters, two bytes each, so the name and its null
                ' fit in the bytes read back below.
                LVI(0).cchTextMax = Bytes.Length \ 2
                ' pszText must be an address in the other process, so it points just past the
                ' LVITEM inside the remote block, where the name will be written.
                LVI(0).pszText = PLVI + Marshal.SizeOf(GetType(LVITEM))
                ' The LVITEM is copied into the remote block before each send, because the list
                ' view reads the mask, item index and buffer pointer from there.
                WriteProcessMemory(Attach, PLVI, Marshal.UnsafeAddrOfPinnedArrayElement(LVI, 0), Marshal.SizeOf(GetType(LVITEM)), iBytes)
                SendMessage(hWndLV, LVM_GETITEMW, Index, PLVI)
                ReadProcessMemory(Attach, PLVI + Marshal.SizeOf(GetType(LVITEM)), Marshal.UnsafeAddrOfPinnedArrayElement(Bytes, 0), Bytes.Length, iBytes)
                ' iBytes is the number of bytes actually read, normally all 512, so the decoded
                ' string can carry leftover characters after the name's terminating null.
                GetDesktopIcons(Index).IconName = System.Text.Encoding.Unicode.GetString(Bytes, 0, CInt(iBytes))
                ' Everything from the first null onward is dropped. For example, a name followed
                ' by a null and older bytes keeps only the name.
                NullPos = InStr(GetDesktopIcons(Index).IconName, vbNullChar)
                If NullPos > 0 Then GetDesktopIcons(Index).IconName = Microsoft.VisualBasic.Left(GetDesktopIcons(Index).IconName, NullPos - 1)
                ' LVM_GETITEMSTATE returns the item's state masked by lParam, so only these four
                ' flags can appear. A focused, selected icon gives 1 Or 2 = 3.
                GetDesktopIcons(Index).IconState = SendMessage(hWndLV, LVM_GETITEMSTATE, Index, CInt(LVIS_FOCUSED Or LVIS_SELECTED Or LVIS_CUT Or LVIS_DROPHILITED))

                ' icon location
                SendMessage(hWndLV, LVM_GETITEMPOSITION, Index, PLVI)
                ReDim PPC(0)
                ' The array is pinned only for the copy and freed right after it, so it is
                ' unpinned before the next ReDim replaces it.
                PinPPC = GCHandle.Alloc(PPC, GCHandleType.Pinned)
                ReadProcessMemory(Attach, PLVI, Marshal.UnsafeAddrOfPinnedArrayElement(PPC, 0), Marshal.SizeOf(GetType(Point)), iBytes)
                PinPPC.Free()
                GetDesktopIcons(Index).IconLocation = PPC(0)

                ' icon rectangle
                ReDim RVI(0)
                PinRVI = GCHandle.Alloc(RVI, GCHandleType.Pinned)
                ' For LVM_GETITEMRECT the rectangle's Left field carries on input which bounds are
                ' wanted. LVIR_SELECTBOUNDS asks for the icon and label together, and the reply
                ' overwrites the whole rectangle.
                RVI(0).Left = LVIR_SELECTBOUNDS
                WriteProcessMemory(Attach, PLVI, Marshal.UnsafeAddrOfPinnedArrayElement(RVI, 0), Marshal.SizeOf(GetType(RECTAPI)), iBytes)
                SendMessage(hWndLV, LVM_GETITEMRECT, Index, PLVI)
                ReadProcessMemory(Attach, PLVI, Marshal.UnsafeAddrOfPinnedArrayElement(RVI, 0), Marshal.SizeOf(GetType(RECTAPI)), iBytes)
                PinRVI.Free()
                ' The Right and Bottom edges are turned into a size. For example, Left 10 and
                ' Right 85 give X = 10 and Width = 75.
                GetDesktopIcons(Index).IconRect.X = RVI(0).Left
                GetDesktopIcons(Index).IconRect.Y = RVI(0).Top
                GetDesktopIcons(Index).IconRect.Width = RVI(0).Right - RVI(0).Left
                GetDesktopIcons(Index).IconRect.Height =RVI(0).Bottom - RVI(0).Top

            Next Index

        Finally
            '
            If PinPPC.IsAllocated Then PinPPC.Free()
            If PinRVI.IsAllocated Then PinRVI.Free()
            PinLVI.Free()
            PinBytes.Free()
            ' With MEM_RELEASE, a size of 0 releases the whole block that VirtualAllocEx reserved.
            VirtualFreeEx(Attach, PLVI, 0, MEM_RELEASE)
            CloseHandle(Attach)

        End Try

    End Function

    ' _________________________________________________________________________
    Friend Function Get_CursorPointedIcon_Info() As String
        ' Every call reads all icons from the list view again, so the result reflects the current
        ' layout. The cost grows with the number of icons.
        Dim DI() As IconParams = GetDesktopIcons()
        For Each x In DI
            ' Icons are tested in index order, and the first rectangle that contains the cursor
            ' position wins.
            If x.IconRect.Contains(System.Windows.Forms.Cursor.Position) Then
                ' The parts are joined with no separators between name, location and rectangle.
                ' For example, a name is followed directly by "{X=20,Y=2}", then the rectangle's
                ' text, then " Iconstate=3".
                Return x.IconName & x.IconLocation.ToString & x.IconRect.ToString & " Iconstate=" & x.IconState.ToString
            End If
        Next
        ' An empty string means that no icon rectangle contains the cursor.
        Return ""
    End Function

    Friend Function Get_CursorPointedIcon_Name() As String
        Dim DI() As IconParams = GetDesktopIcons()
        For Each x In DI
            ' This is the same hit test as Get_CursorPointedIcon_Info, but it returns only the
            ' trimmed name.
            If x.IconRect.Contains(System.Windows.Forms.Cursor.Position) Then
                Return x.IconName
            End If
        Next
        Return ""
    End Function

End Module
