' Sets up a warm-up task that adds a blank workbook after Excel opens and whose three marks are
' random coin flips, not checks of the workbook. AfterOpen posts a message from Excel's XLDESK
' window about its first child window. Mark1 must run first, because it creates the generator that
' Mark2 and Mark3 reuse.
Imports Allevo.Office
Imports Allevo.Windows.Algorism
Imports Allevo.Windows
Imports Allevo.Windows.Win32

Public Class Q0_00
    Inherits clsExcelQuest
    Public Sub New()

    End Sub

    Public Overrides Sub AfterOpen()
        MyBase.AfterOpen()
        _Excel.App.Workbooks.Add()

        ' メッセージバーの非表示
        Try
            Dim parent As IntPtr = _Excel.Hwnd
            Dim hwndDesk As IntPtr = clsWinApi.FindWindowEx(parent, IntPtr.Zero, "XLDESK", Nothing)
            If hwndDesk <> IntPtr.Zero Then
                Dim hwndMessageBar As IntPtr = clsWinApi.GetWindow(hwndDesk, clsWinApi.GetWindowCommands.GW_CHILD)
                If hwndMessageBar <> IntPtr.Zero Then
                    clsWinApi.PostMessage(hwndDesk, 549, CType(hwndMessageBar, Integer), Nothing)
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Dim _r As System.Random

    Protected Overrides Function Mark1() As Boolean
        ' The generator is reseeded on each Mark1 call, so a new marking round starts a fresh
        ' sequence.
        _r = New Random(DateTime.Now.GetHashCode)
        ' Next(0, 2) yields 0 or 1, so each mark passes about half the time.
        Return _r.Next(0, 2) = 1
    End Function

    Protected Overrides Function Mark2() As Boolean
        Return _r.Next(0, 2) = 1
    End Function

    Protected Overrides Function Mark3() As Boolean
        Return _r.Next(0, 2) = 1
    End Function

End Class
