' Stand-in for the Windows window API (user32), which does not exist here: no window is ever
' found (IntPtr.Zero, 0) and messages go nowhere.
Namespace Allevo.Windows.Win32

    ''' <summary>Stand-in for the user32 wrapper.</summary>
    Public Class clsWinApi
        Public Enum GetWindowCommands
            GW_CHILD = 5
        End Enum

        Public Shared Function FindWindowEx(hwndParent As IntPtr, hwndChildAfter As IntPtr, className As String, windowName As String) As IntPtr
            Return IntPtr.Zero
        End Function

        Public Shared Function GetWindowText(hwnd As IntPtr, text As System.Text.StringBuilder, maxCount As Integer) As Integer
            Return 0
        End Function

        Public Shared Function GetWindow(hwnd As IntPtr, cmd As GetWindowCommands) As IntPtr
            Return IntPtr.Zero
        End Function

        Public Shared Function PostMessage(hwnd As IntPtr, msg As Integer, wParam As Integer, lParam As IntPtr) As Integer
            Return 0
        End Function

        Public Shared Function IsWindow(hwnd As IntPtr) As Integer
            Return 0
        End Function

        Public Shared Function GetWindowThreadProcessId(hwnd As IntPtr, ByRef processId As Integer) As Integer
            processId = 0
            Return 0
        End Function

        Public Shared Function SetForegroundWindow(hwnd As IntPtr) As Integer
            Return 0
        End Function
    End Class

End Namespace
