' Grades window settings: Mark1 checks a horizontal split on the first sheet, and Mark2 checks
' full-screen mode. AfterOpen and BeforeClose both turn full screen off, so Mark2 only passes when
' full screen is switched on while the workbook is open, and the application leaves that mode
' before closing.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop


Public Class Q5_17
    Inherits clsExcelQuest

    Public Overrides Sub AfterOpen()
        _Excel.App.DisplayFullScreen = False
        MyBase.AfterOpen()
    End Sub
    Public Overrides Sub BeforeClose()
        _Excel.App.DisplayFullScreen = False
        MyBase.BeforeClose()
    End Sub

    Protected Overrides Function Mark1() As Boolean

        Dim result As New clsResult
        Try
            Dim tempWindow As Excel.Window = _Excel.App.ActiveWindow
            Dim tempBook As Excel.Workbook = _Excel.App.ActiveWorkbook
            Dim firstSheet As Excel.Worksheet = tempBook.Sheets(1)
            Dim tempSheet As Excel.Worksheet

            tempSheet = tempBook.ActiveSheet

            ' Split settings belong to the window's active sheet, so the first sheet is activated
            ' for reading and the original sheet is activated again afterwards.
            If Not firstSheet.Equals(tempSheet) Then
                firstSheet.Activate()
            End If

            '●先頭タブのシートのウィンドウが表示されている
            result.AddResult(tempWindow.SplitColumn = 0)
            result.AddResult(tempWindow.FreezePanes = False)

            ' SplitRow 13 puts rows 1 to 13 in the upper pane, which the visible row count
            ' confirms; the lower pane must be scrolled so that its first visible row is 24.
            If tempWindow.SplitRow = 13 Then

                result.AddResult(tempWindow.Panes(1).ScrollRow = 1)
                result.AddResult(tempWindow.Panes(1).VisibleRange.Rows.Count = 13)
                result.AddResult(tempWindow.Panes(2).ScrollRow = 24)
            Else
                result.AddResult(False)
            End If

            If Not firstSheet.Equals(tempSheet) Then
                tempSheet.Activate()
            End If


        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult
        Try
            result.AddResult(_Excel.App.DisplayFullScreen)
        Catch ex As Exception
            result.AddResult(False)
        End Try
        Return result.IsRight

    End Function

End Class
