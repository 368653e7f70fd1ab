' Grades the first sheet of the active workbook. Mark1 requires each cell in F4:F34 to hold an
' IFERROR ratio of column E over column D with a fallback text, and fills that alternate by row.
' It also checks neighbouring cells so that a range filled too far fails. Mark2 requires an
' autofilter anchored at A3 and spanning six columns, with a single equality criterion on the
' third column and no filter on the others.
Imports System.Windows.Forms
Imports System.Drawing
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Q2_01
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim ret As New clsResult
        Dim ws As Excel.Worksheet
        Dim c As Excel.Range
        Try
            ws = _Excel.App.ActiveWorkbook.Sheets(1)
            '34行目まで
            For i As Integer = 4 To 34
                c = ws.Cells(i, 6)

                ' The expected formula is rebuilt for each row with relative references, so row 4
                ' must read exactly =IFERROR(E4/D4,"判定不可").
                ret.AddResult(CStr(c.Formula) = "=IFERROR(E" & i & "/D" & i & ",""判定不可"")")
                ' Even rows take one fill colour and odd rows the other. F4 and F34 therefore both
                ' need the even-row colour, and F5 the odd-row one.
                If i Mod 2 = 0 Then
                    ret.AddResult(CInt(c.Interior.Color) = 14277081)
                Else
                    ret.AddResult(CInt(c.Interior.Color) = 16777215)
                End If

            Next

            ret.AddResult(CStr(ws.Range("F3").Value) = "前年比")
            ' F35 and G34 must be empty, so formulas carried past row 34 or into column G fail the
            ' check.
            ret.AddResult(CStr(ws.Range("F35").Formula) = "")
            ret.AddResult(CStr(ws.Range("E4").Value) = "19980")
            ret.AddResult(CStr(ws.Range("G34").Formula) = "")
        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim ret As New clsResult
        Try
            Dim ws As Excel.Worksheet
            ws = _Excel.App.ActiveWorkbook.Sheets(1)

            ret.AddResult(ws.AutoFilter.FilterMode)                 '「オートフィルタ設定あり」が成り立つ
            ret.AddResult(ws.AutoFilter.Range.Column = 1)           '「オートフィルタ範囲の列：１」が成り立つ
            ret.AddResult(ws.AutoFilter.Range.Row = 3)              '「オートフィルタ範囲の行：３」が成り立つ
            ret.AddResult(ws.AutoFilter.Range.Columns.Count = 6)    '「オートフィルタ範囲の列数：６」が成り立つ
            ret.AddResult(ws.AutoFilter.Filters(3).On)              '「３列目でフィルタが使われている」が成り立つ
            ret.AddResult(ws.AutoFilter.Filters(3).Count = 1)       '「３列目のフィルタ項目数：１」が成り立つ
            ret.AddResult(CStr(ws.AutoFilter.Filters(3).Criteria1) = "=山内　雄介") ' 「３列目の検索文字列：=山内　雄介」が成り立つ
            ret.AddResult(ws.AutoFilter.Filters(3).Operator = 0)
            ret.AddResult(ws.AutoFilter.Filters(1).On = False)      '1列目でフィルタが使われている」が成り立たない
            ret.AddResult(ws.AutoFilter.Filters(2).On = False)      '2列目でフィルタが使われている」が成り立たない
            ret.AddResult(ws.AutoFilter.Filters(4).On = False)      '4列目でフィルタが使われている」が成り立たない
            ret.AddResult(ws.AutoFilter.Filters(5).On = False)      '5列目でフィルタが使われている」が成り立たない
            ret.AddResult(ws.AutoFilter.Filters(6).On = False)      '6列目でフィルタが使われている」が成り立たない

        Catch ex As Exception
            ret.AddResult(False)
        End Try
        Return ret.IsRight
    End Function
End Class
