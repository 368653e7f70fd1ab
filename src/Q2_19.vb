' Grades two steps on the first worksheet of the active workbook. Mark1 checks the year-on-year
' column and Mark2 checks the one-page print setup.
Imports Microsoft.Office.Interop

Public Class Q2_19
    Inherits clsExcelQuest


    '前年比列の追加
    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Worksheets(1)
            ' F4 must hold this exact IFERROR formula text, while F5 must remain the plain ratio,
            ' so only row 4 is expected to be wrapped.
            r.AddResult(ws.Range("F4").Formula = "=IFERROR(E4/D4,""判定不可"")")
            r.AddResult(ws.Range("F3").Text = "前年比")
            r.AddResult(ws.Range("F5").Formula = "=E5/D5")
            ' Text is the displayed string, so E4 must show the thousands separator.
            r.AddResult(ws.Range("E4").Text = "19,980")
            r.AddResult(ws.Range("G4").Text = "")
        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

    '１ページに印刷
    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult
        Try
            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Worksheets(1)
            r.AddResult(CInt(ws.PageSetup.FitToPagesWide) = 1)
            r.AddResult(CInt(ws.PageSetup.FitToPagesTall) = 1)
            r.AddResult(ws.PageSetup.PaperSize = Excel.XlPaperSize.xlPaperA4)
            r.AddResult(ws.PageSetup.Orientation = Excel.XlPageOrientation.xlPortrait)
            ' Zoom reads False once fit-to-page scaling applies, and Not CBool(False) passes; a
            ' number such as 100 gives Not True and fails.
            r.AddResult(Not CBool(ws.PageSetup.Zoom))
        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

End Class
