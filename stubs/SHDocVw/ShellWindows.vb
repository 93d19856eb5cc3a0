' Stand-in for the shell's COM interop SHDocVw.ShellWindows / SHDocVw.InternetExplorer.
' There is no Windows shell here, so no Explorer window is ever open and the list is empty.

''' <summary>The open shell windows; none on this machine.</summary>
Public Class ShellWindows
    Implements IEnumerable

    Private ReadOnly m_Windows As New List(Of InternetExplorer)

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_Windows.GetEnumerator()
    End Function
End Class

''' <summary>One shell window: its handle, host program and location.</summary>
Public Class InternetExplorer
    Public Property HWND As Integer
    Public Property FullName As String = ""
    Public Property LocationURL As String = ""
End Class
