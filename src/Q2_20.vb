' Grades two steps on the first sheet of the active workbook. Mark1 requires that no cell comments
' remain and that E12 displays 35. Mark2 requires three five-row vertical merges in column A with
' general alignment, and requires their neighbours to stay unmerged. Any exception during the
' checks records a single failure.
Imports Microsoft.Office.Interop

Public Class Q2_20
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            r.AddResult(ws.Comments.Count = 0)
            r.AddResult(ws.Range("E12").Text = "35")
        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

    '書式のコピー
    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult
        Try
            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets(1)
            ' MergeArea of a merged cell spans the whole block, so Count = 5 together with the
            ' addresses below fixes each block at exactly five rows, e.g. A4 through A8.
            r.AddResult(ws.Range("A4").MergeArea.Count = 5)
            r.AddResult(ws.Range("A9").MergeArea.Count = 5)
            r.AddResult(ws.Range("A14").MergeArea.Count = 5)
            r.AddResult(ws.Range("A4").MergeCells = True)
            r.AddResult(ws.Range("A9").MergeCells = True)
            r.AddResult(ws.Range("A14").MergeCells = True)
            r.AddResult(ws.Range("A4").MergeArea.Address(, , Excel.XlReferenceStyle.xlA1) = "$A$4:$A$8")
            r.AddResult(ws.Range("A9").MergeArea.Address(, , Excel.XlReferenceStyle.xlA1) = "$A$9:$A$13")
            r.AddResult(ws.Range("A14").MergeArea.Address(, , Excel.XlReferenceStyle.xlA1) = "$A$14:$A$18")
            ' HorizontalAlignment comes back as an Object, so it is converted with CInt before it
            ' is compared with the enum.
            r.AddResult(CInt(ws.Range("A4").MergeArea.HorizontalAlignment) = Excel.XlHAlign.xlHAlignGeneral)
            r.AddResult(CInt(ws.Range("A9").MergeArea.HorizontalAlignment) = Excel.XlHAlign.xlHAlignGeneral)
            r.AddResult(CInt(ws.Range("A14").MergeArea.HorizontalAlignment) = Excel.XlHAlign.xlHAlignGeneral)
            'Range("A3", "A19") remains the same; they are not changed.
            r.AddResult(ws.Range("A3").MergeCells = False)
            r.AddResult(ws.Range("A19").MergeCells = False)
            r.AddResult(ws.Range("B4").MergeCells = False)
            r.AddResult(ws.Range("B9").MergeCells = False)
            r.AddResult(ws.Range("B14").MergeCells = False)

        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

End Class
