' Grades two steps in a wine price workbook. Mark1 reads the formula in D2 of sheet ワイン to decide
' which of two accepted reference forms was used, then requires each row from 3 to 27 to use that
' same form. It also checks the D27 borders and checks that nearby cells are untouched. Mark2
' checks the AutoFilter on ワイン, then switches to sheet イタリア to compare the copied cells and their
' borders. A missing sheet makes the lookup throw, and the Catch turns that into a failed check.
Imports Microsoft.Office.Interop

Public Class Q2_21
    Inherits clsExcelQuest

    '数式の貼り付け
    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets("ワイン")
            Dim patern As Integer = 0
            ' Pattern 1 is the fully absolute $I$1 and pattern 2 is the row-only I$1; either keeps
            ' row 1 fixed when the formula is filled down. Any other D2 formula leaves patern at
            ' 0.
            If (ws.Range("D2").Formula = "=C2-C2*$I$1") Then patern = 1 Else If (ws.Range("D2").Formula = "=C2-C2*I$1") Then patern = 2
            If (patern > 0) Then
                ' D2 itself is not rechecked here; for row 5 under pattern 1 the expected text is
                ' =C5-C5*$I$1.
                For i As Integer = 3 To 27
                    If (patern = 1) Then
                        r.AddResult(ws.Range("D" & i).Formula = "=C" & i & "-C" & i & "*$I$1")
                    Else
                        r.AddResult(ws.Range("D" & i).Formula = "=C" & i & "-C" & i & "*I$1")
                    End If
                Next
                ' D27 is the last row of the loop; its top edge must be dotted and its other edges
                ' continuous.
                r.AddResult(ws.Range("D27").Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlDot)
                r.AddResult(ws.Range("D27").Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous)
                r.AddResult(ws.Range("D27").Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous)
                r.AddResult(ws.Range("D27").Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous)
                r.AddResult(ws.Range("D27").Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                r.AddResult(ws.Range("D27").Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                'Not changed not selected.
                r.AddResult(ws.Range("D1").Formula = "卸値")
                r.AddResult(ws.Range("D28").Formula = "")
                r.AddResult(ws.Range("C2").Formula = "1800")
                r.AddResult(ws.Range("E27").Formula = "ロゼ")
            Else
                r.AddResult(False) 'get out of transcript
            End If
        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

    '複数の列の抽出
    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult
        Try
            Dim ws As Excel.Worksheet = _Excel.App.ActiveWorkbook.Sheets("ワイン")
            ' The filter must be active, start at A1 and span six columns, with only column 6
            ' filtered on the single value =イタリア.
            r.AddResult(ws.AutoFilter.FilterMode)
            r.AddResult(ws.AutoFilter.Range.Column = 1)
            r.AddResult(ws.AutoFilter.Range.Row = 1)
            r.AddResult(ws.AutoFilter.Range.Columns.Count = 6)
            r.AddResult(ws.AutoFilter.Filters(6).Count = 1)
            r.AddResult(ws.AutoFilter.Filters(6).Criteria1 = "=イタリア")
            r.AddResult(ws.AutoFilter.Filters(6).On)
            r.AddResult(ws.AutoFilter.Filters(6).Operator = 0)
            r.AddResult(ws.AutoFilter.Filters(1).On = False)
            r.AddResult(ws.AutoFilter.Filters(2).On = False)
            r.AddResult(ws.AutoFilter.Filters(3).On = False)
            r.AddResult(ws.AutoFilter.Filters(4).On = False)
            r.AddResult(ws.AutoFilter.Filters(5).On = False)
            ws = _Excel.App.ActiveWorkbook.Sheets("イタリア")
            ' Expected displayed text of the first five rows and four columns of イタリア; the empty
            ' fourth column and fifth row make any extra copied column or row fail.
            Dim origin As String(,) = New String(,) { _
                        {"品名コード", "品名", "種別", ""}, _
                        {"1007", "オランシェ", "スパークリング", ""}, _
                        {"1017", "ルグランジェ", "ロゼ", ""}, _
                        {"1020", "キルヒアイス", "ロゼ", ""}, _
                        {"", "", "", ""} _
                    }
            For i As Integer = 0 To origin.GetLength(0) - 1
                For j As Integer = 0 To origin.GetLength(1) - 1
                    r.AddResult(ws.Cells(i + 1, j + 1).Text = origin(i, j))
                Next
            Next
            ' Covers A2:C4, the three data rows under the header; each cell is checked on its own,
            ' so its inside-border entries must read as none.
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    Dim b1 As Excel.Borders = ws.Cells(i + 2, j + 1).Borders
                    r.AddResult(b1(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous)
                    r.AddResult(b1(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous)
                    r.AddResult(b1(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous)
                    r.AddResult(b1(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous)
                    r.AddResult(b1(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                    r.AddResult(b1(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlLineStyleNone)
                Next
            Next
        Catch ex As Exception
            r.AddResult(False) 'for safety
        End Try
        Return r.IsRight
    End Function

End Class
