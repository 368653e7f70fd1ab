' Grades page layout on the first sheet: Mark1 requires the print area to be cleared, and Mark2
' requires page break preview with a vertical break placed at column F. Failures and exceptions
' are recorded in a clsResult whose IsRight value is returned.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Public Class Q5_15
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim result As New clsResult
        Try
            Dim pageSetup As Excel.PageSetup
            Dim sheet1 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            '●現在設定されている印刷範囲が設定が解除されている
            pageSetup = sheet1.PageSetup
            result.AddResult(IsNothing(pageSetup.PrintArea))
        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight

    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim result As New clsResult
        Try
            Dim sheet1 As Excel._Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)

            result.AddResult(CompWindowView(_Excel.App.ActiveWindow, sheet1, Excel.XlWindowView.xlPageBreakPreview))

            ' Column 6 is F, so the first page ends after column E.
            result.AddResult(sheet1.VPageBreaks(1).Location.Column = 6)
            result.AddResult(sheet1.VPageBreaks(1).Location.Row = 1)

            ' A print area is optional here; when one exists, it must start at A1 and end in
            ' column J, with any last row.
            If Not IsNothing(sheet1.PageSetup.PrintArea) Then
                result.AddResult(BeginWith(sheet1.PageSetup.PrintArea, "$A$1:$J$"))
            End If

        Catch ex As Exception
            result.AddResult(False)
        End Try

        Return result.IsRight

    End Function

End Class
