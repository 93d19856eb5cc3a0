Imports System.Runtime.InteropServices

''' <summary>
''' Returns shell icons. With SHGFI_USEFILEATTRIBUTES the file need not exist; the icon is chosen
''' from the name's extension and the attribute passed.
''' </summary>
Public Class FileIcons

    '###############################################################
    'API and its constants and Structures
    Private Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As Integer
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' The flags are combined with Or. SHGFI_LARGEICON is 0, so getIcon and getLargeIcon return the
    ''' same icon.
    ''' </summary>
    Private Const SHGFI_USEFILEATTRIBUTES As Short = &H10
    Private Const SHGFI_ICON As Short = &H100
    Private Const FILE_ATTRIBUTE_NORMAL As Short = &H80
    Private Const FILE_ATTRIBUTE_DIRECTORY As Short = &H10
    Private Const SHGFI_TYPENAME As Short = &H400
    Private Const SHGFI_DISPLAYNAME As Short = &H200
    Private Const SHGFI_SMALLICON As Short = &H1
    Private Const SHGFI_LARGEICON As Short = &H0

    Private Structure SHFILEINFO
        Dim hIcon As IntPtr
        Dim iIcon As Integer
        Dim dwAttributes As Integer
        ''' <summary>
        ''' These sizes set the fixed character fields of the structure, so Marshal.SizeOf yields
        ''' the size that SHGetFileInfoA is told it may fill.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Dim szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Dim szTypeName As String
    End Structure

    ''''''
    Public Shared Function getIcon(ByVal sFileName As String) As System.Drawing.Icon
        Return _getIcon(sFileName, SHGFI_ICON Or SHGFI_USEFILEATTRIBUTES Or SHGFI_LARGEICON)
    End Function
    Public Shared Function getSmallIcon(ByVal sFileName As String) As System.Drawing.Icon
        Return _getIcon(sFileName, SHGFI_ICON Or SHGFI_USEFILEATTRIBUTES Or SHGFI_SMALLICON)
    End Function
    Public Shared Function getLargeIcon(ByVal sFileName As String) As System.Drawing.Icon
        Return _getIcon(sFileName, SHGFI_ICON Or SHGFI_USEFILEATTRIBUTES Or SHGFI_LARGEICON)
    End Function
    ''''''
    Private Shared Function _getIcon(ByVal sFileName As String, ByVal uFlags As Integer) As System.Drawing.Icon
        Dim oIcon As System.Drawing.Icon = Nothing
        Dim oFileInfo As New SHFILEINFO
        Try
            ' If the call fails, hIcon stays zero and Icon.FromHandle throws; the exception is
            ' caught and Nothing is returned. The returned icon is a copy that owns its handle,
            ' so the shell's handle is destroyed at once.
            SHGetFileInfo(sFileName, FILE_ATTRIBUTE_NORMAL, oFileInfo, Marshal.SizeOf(oFileInfo), uFlags)
            oIcon = System.Drawing.Icon.FromHandle(oFileInfo.hIcon).Clone()
            DestroyIcon(oFileInfo.hIcon)
        Catch
        End Try
        Return oIcon
    End Function
    ''''''''''''''
    Public Shared Function getFolderIcon() As System.Drawing.Icon
        ' The folder icon comes from the directory attribute alone, not from any real path.
        Return _getFolderIcon("", SHGFI_ICON Or SHGFI_USEFILEATTRIBUTES Or SHGFI_LARGEICON)
    End Function
    Public Shared Function getFolderSmallIcon() As System.Drawing.Icon
        Return _getFolderIcon("", SHGFI_ICON Or SHGFI_USEFILEATTRIBUTES Or SHGFI_SMALLICON)
    End Function
    Public Shared Function getFolderLargeIcon() As System.Drawing.Icon
        Return _getFolderIcon("", SHGFI_ICON Or SHGFI_USEFILEATTRIBUTES Or SHGFI_LARGEICON)
    End Function
    ''''''''''''''
    Private Shared Function _getFolderIcon(ByVal sFileName As String, ByVal uFlags As Integer) As System.Drawing.Icon
        Dim oFileInfo As New SHFILEINFO
        SHGetFileInfo(sFileName, FILE_ATTRIBUTE_DIRECTORY, oFileInfo, Marshal.SizeOf(oFileInfo), uFlags)
        ' Unlike _getIcon there is no Try here, so a failed lookup throws from FromHandle to the
        ' caller. As there, a copy is returned and the shell's handle is destroyed.
        _getFolderIcon = System.Drawing.Icon.FromHandle(oFileInfo.hIcon).Clone()
        DestroyIcon(oFileInfo.hIcon)
    End Function

End Class
