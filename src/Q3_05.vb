' Grades two steps on the first worksheet of the active workbook, and each step returns the
' IsRight verdict of a clsResult fed one Boolean per check. Mark1 inspects the table's formatting
' and displayed contents, and Mark2 inspects the status formula in J10 and the cells around it. An
' exception while reading the sheet is recorded as a False result instead of propagating.
Imports Microsoft.Office.Interop

Public Class Q3_05
    Inherits clsExcelQuest

    Protected Overrides Function Mark1() As Boolean
        Dim r As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet)
                ' Conditional formats must be absent from the whole sheet, not just the table.
                r.AddResult(.Cells.FormatConditions.Count = 0)

                r.AddResult(Not IsNothing(.Range("A5:J36").Style))
                ' Borders are sampled on the header row and the four corner cells of A5:J36, not
                ' on every cell.
                r.AddResult(.Range("A5:J5").Borders.LineStyle = Excel.XlLineStyle.xlContinuous)
                r.AddResult(.Range("A6").Borders.LineStyle = Excel.XlLineStyle.xlContinuous)
                r.AddResult(.Range("J6").Borders.LineStyle = Excel.XlLineStyle.xlContinuous)
                r.AddResult(.Range("A36").Borders.LineStyle = Excel.XlLineStyle.xlContinuous)
                r.AddResult(.Range("J36").Borders.LineStyle = Excel.XlLineStyle.xlContinuous)

                r.AddResult(.Range("A5").Text = "月日")
                r.AddResult(.Range("J5").Text = "入金確認")
                r.AddResult(.Range("A36").Text = "1月31日")
                ' Text is the displayed string, so I36 must show a thousands separator, and the
                ' value 219600 shown without one fails.
                r.AddResult(.Range("I36").Text = "219,600")
            End With
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

    Protected Overrides Function Mark2() As Boolean
        Dim r As New clsResult
        Try
            With CType(_Excel.App.ActiveWorkbook.Sheets(1), Excel._Worksheet)
                ' Four spellings are accepted: either operand order, with or without absolute
                ' column references.
                r.AddResult(.Range("J10").Formula = "=IF(H10=I10,""処理済"",""未処理"")" _
                                  Or .Range("J10").Formula = "=IF($H10=$I10,""処理済"",""未処理"")" _
                                  Or .Range("J10").Formula = "=IF(I10=H10,""処理済"",""未処理"")" _
                                  Or .Range("J10").Formula = "=IF($I10=$H10,""処理済"",""未処理"")")
                ' The cells above, below and right of J10, and the source cell I10, must not start
                ' with =IF, which confines the formula to J10.
                r.AddResult(Not BeginWith(.Range("J9").Formula, "=IF"))
                r.AddResult(Not BeginWith(.Range("J11").Formula, "=IF"))
                r.AddResult(Not BeginWith(.Range("K10").Formula, "=IF"))
                r.AddResult(Not BeginWith(.Range("I10").Formula, "=IF"))

            End With
        Catch ex As Exception
            r.AddResult(False)
        End Try
        Return r.IsRight
    End Function

 
End Class
